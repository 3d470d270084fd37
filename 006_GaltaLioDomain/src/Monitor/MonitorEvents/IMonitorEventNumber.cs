/*
 * Exposes an event's number, read-only, as a byte from 0 to 255.
 */
namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public interface IMonitorEventNumber
    {
        byte Number { get; }
    }
}
