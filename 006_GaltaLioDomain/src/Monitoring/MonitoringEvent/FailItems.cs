namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum FailItems
    {
        POWER = 0
    }
}
