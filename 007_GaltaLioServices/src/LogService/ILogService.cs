/*
 * Loads the event list for a device type, maps a monitor event to log entries, and can be reset.
 * The direction argument defaults to the zero value of EventsDirection.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;

namespace GaltaLio.Services.LogService
{
    public interface ILogService
    {
        void LoadEventsListForDevice(DeviceType deviceType);
        ICollection<LogEvent> GetEventName(MonitorEventBase monitorEvent, EventsDirection direction = default(EventsDirection));
        void Reset();
    }
}
