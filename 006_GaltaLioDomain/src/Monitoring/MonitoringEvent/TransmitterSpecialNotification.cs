namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterSpecialNotification
    {
        ConfigurationChangeStart = 0,
        ConfigurationChange = 1,
        FirmwareUpgradeStart = 2,
        FirmwareChanged = 3
    }
}
