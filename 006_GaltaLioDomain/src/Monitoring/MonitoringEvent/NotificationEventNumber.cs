namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum NotificationEventNumber
    {
        TIME_UPDATE = 0,
        CONFIGURATION_CHANGE_START = 1,
        CONFIGURATION_CHANGED = 2,
        FIRMWARE_UPGRADE_START = 3,
        FIRMWARE_CHANGED = 4,
        WIFI_WATCHDOG = 5,
        STARTUP = 6
    }
}
