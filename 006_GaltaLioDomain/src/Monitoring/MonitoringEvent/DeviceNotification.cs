namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum DeviceNotification
    {
        TimeUpdate = 0,
        ConfigurationChangeStart = 1,
        ConfigurationChanged = 2,
        FirmwareUpgradeStart = 3,
        FirmwareChanged = 4,
        GsmWatchdogMessage = 5,
        GprsWatchdogMessage = 6,
        Startup = 7,
        CLIP = 8
    }
}
