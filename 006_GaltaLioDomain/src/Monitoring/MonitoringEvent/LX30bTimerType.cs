namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum LX30bTimerType
    {
        Offhook = 0,
        OffhookIdle = 1
    }
}
