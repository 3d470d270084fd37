/*
 * Exposes, read-only, the MonitoringEventType that an event carries.
 */
using GaltaLio.Domain.MonitoringEvent;
using System;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public interface IMonitorEventType
    {
        MonitoringEventType Type { get; }
    }
}
