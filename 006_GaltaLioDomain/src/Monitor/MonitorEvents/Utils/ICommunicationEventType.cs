/*
 * Exposes, read-only, the CommunicationEventType that an event carries.
 */
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using System;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Utils
{
    public interface ICommunicationEventType
    {
        CommunicationEventType Type { get; }
    }
}
