namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    // Values are not given anywhere in the sources; numbered in order of first use.
    public enum TransmitterState
    {
        Jammed = 0,
        Service = 1
    }
}
