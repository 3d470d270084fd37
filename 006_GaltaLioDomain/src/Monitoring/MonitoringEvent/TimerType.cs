namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TimerType
    {
        OFF_HOOK = 0,
        OFF_HOOK_IDLE = 1
    }
}
