namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Marks monitor events that carry a panel event (type and number) with its info.
    /// </summary>
    public interface IMonitorEventInfo
    {
    }
}
