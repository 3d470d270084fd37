namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterNotification
    {
        TimeUpdate = 0,
        Rs232Test = 1,
        GprsWatchdog = 2,
        Startup = 3,
        ClipNumber = 4
    }
}
