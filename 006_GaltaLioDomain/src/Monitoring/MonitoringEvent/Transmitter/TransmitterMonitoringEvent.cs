/*
 * Describes one transmitter monitoring event: its type and number, which channels monitor it, a
 * status message index, a description string and a list of SMS notifications. Equality uses only
 * the type and number, the same pair that Key packs into 16 bits. Clone copies every setting and
 * clones each notification.
 */
#region Using Directives

using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Utils;

using System;
using System.Collections.Generic;

#endregion

namespace GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter
{
    public class TransmitterMonitoringEvent : IEquatable<TransmitterMonitoringEvent>, ICloneable
    {
        public TransmitterMonitoringEvent()
        {
            EventType = MonitoringEventType.InputArm;
            Number = 0;
            SiaDc09DescriptionOnEvent = String.Empty;
            SmsNotifications = new List<TransmitterEventSmsNotification>();
        }

        public TransmitterMonitoringEvent(TransmitterMonitoringEvent other)
        {
            // This constructor copies only the type, number and description; the channel flags and
            // StatusMessageIndex keep their defaults, and the notification list starts empty.
            EventType = other.EventType;
            Number = other.Number;
            SiaDc09DescriptionOnEvent = other.SiaDc09DescriptionOnEvent;
            SmsNotifications = new List<TransmitterEventSmsNotification>();
        }

        public MonitoringEventType EventType { get; set; }

        public byte Number { get; set; }

        public Int16 StatusMessageIndex { get; set; }

        public Boolean IsEthernetMonitoring { get; set; }

        public Boolean IsSmsMonitoring { get; set; }

        public Boolean IsCellularNetworkMonitoring { get; set; }

        public Boolean IsSkipInitialStateInMonitoring { get; set; }

        public String SiaDc09DescriptionOnEvent { get; set; }

        public IList<TransmitterEventSmsNotification> SmsNotifications { get; set; }

        public override bool Equals(object obj)
        {
            return (Equals(obj as TransmitterMonitoringEvent));
        }

        public bool Equals(TransmitterMonitoringEvent other)
        {
            // A null argument yields false, and so does any object that is not a
            // TransmitterMonitoringEvent when it arrives through Equals(object).
            return (other != null &&
                         this.EventType.Equals(other.EventType) && this.Number == other.Number
                        );
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public object Clone()
        {
            var smsNotifications = new List<TransmitterEventSmsNotification>();
            // SmsNotifications must not be null here; each entry is cloned, so the copy's list
            // shares no notification objects with the original.
            foreach (var item in SmsNotifications)
            {
                smsNotifications.Add(item.Clone() as TransmitterEventSmsNotification);
            }   
      
            return new TransmitterMonitoringEvent
            {
                EventType = this.EventType,
                IsEthernetMonitoring = this.IsEthernetMonitoring,
                IsSmsMonitoring = this.IsSmsMonitoring,
                IsCellularNetworkMonitoring = this.IsCellularNetworkMonitoring,
                IsSkipInitialStateInMonitoring = this.IsSkipInitialStateInMonitoring,
                StatusMessageIndex = this.StatusMessageIndex,
                SiaDc09DescriptionOnEvent = this.SiaDc09DescriptionOnEvent,
                Number = this.Number,
                SmsNotifications = smsNotifications,
            };
        }
        /// <summary>
        /// Example: if EventType casts to 2 and Number is 7, Key is (2 &lt;&lt; 8) + 7 = 519, the
        /// same layout as MonitoringEventBase.Id.
        /// </summary>
        public UInt16 Key => (UInt16)(((int) EventType << 8) + Number);
    }
}
