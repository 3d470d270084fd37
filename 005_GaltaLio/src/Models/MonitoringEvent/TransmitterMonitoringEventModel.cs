/*
 * Holds per-event transmitter settings used in the group tree. A new instance starts with every
 * channel, both event kinds, status and output control enabled and skip-initial-state on, so
 * IsDeviceEvent is true. It also starts with an empty description and an empty notification list.
 * IsSkipInitialStateEvent stays false, so IsSkipInitialState reaches records only once that flag
 * is set.
 */
using System.Collections.Generic;

namespace GaltaLio.Models.MonitoringEvent
{
    public class TransmitterMonitoringEventModel : MonitoringEventModelBase
    {
        public bool IsGprs { get; set; }
        public bool IsSms { get; set; }
        public bool IsEthernet { get; set; }
        public bool IsSkipInitialState { get; set; }
        public bool IsSkipInitialStateEvent { get; set; }
        public bool IsStatusEvent { get; set; }
        public bool IsOutputControlEvent { get; set; }
        public short StatusMessageIndex { get; set; }
        public IList<Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterEventSmsNotification> SmsNotifications { get; set; }
        public string SiaDc09DescriptionOnEvent { get; set; }

        public TransmitterMonitoringEventModel()
        {
            IsGprs = true;
            IsSms = true;
            IsEthernet = true;
            IsSmsNotificationEvent = true;
            IsMonitoringEvent = true;
            IsStatusEvent = true;
            IsOutputControlEvent = true;
            IsSkipInitialState = true;
            SiaDc09DescriptionOnEvent = string.Empty;
            SmsNotifications = new List<Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterEventSmsNotification>();
        }
    }
}
