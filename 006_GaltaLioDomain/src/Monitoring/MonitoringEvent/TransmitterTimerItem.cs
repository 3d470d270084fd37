namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterTimerItem
    {
        OffHook = 0,
        OffHookIdle = 1,
        Rs232 = 2
    }
}
