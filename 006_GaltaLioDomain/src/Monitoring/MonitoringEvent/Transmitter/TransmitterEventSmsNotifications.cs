/*
 * Wraps a list of SMS notifications and starts it empty, so callers can add entries without a null
 * check.
 */
#region Using Directives

using System.Collections.Generic;

#endregion

namespace GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter
{
    public class TransmitterEventSmsNotifications
    {
        public IList<TransmitterEventSmsNotification> Notifications { get; set; }

        public TransmitterEventSmsNotifications() { Notifications = new List<TransmitterEventSmsNotification>(); }
    }
}
