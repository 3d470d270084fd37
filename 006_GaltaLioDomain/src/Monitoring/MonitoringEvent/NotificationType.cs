namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum NotificationType
    {
        TimeUpdate = 0,
        ConfigChangeStart = 1,
        ConfigChange = 2,
        FirmwareUpgradeStart = 3,
        FirmwareUpgrade = 4,
        GsmWatchDog = 5,
        GprsWatchDog = 6
    }
}
