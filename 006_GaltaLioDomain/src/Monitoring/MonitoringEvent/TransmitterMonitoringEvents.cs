/*
 * Groups the transmitter monitoring events with two string lists, phone numbers and messages, all
 * created empty so they can be filled directly. Clone builds new lists for all three, cloning each
 * event and copying the strings into fresh lists.
 */
#region Using Directives

using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;

using System;
using System.Collections.Generic;

#endregion

namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    public class TransmitterMonitoringEvents : ICloneable
    {
        public List<TransmitterMonitoringEvent> Events { get; set; }
        public List<String> PhoneNumbers { get; set; }
        public List<String> Messages { get; set; }

        public TransmitterMonitoringEvents()
        {
            Events = new List<TransmitterMonitoringEvent>();
            PhoneNumbers = new List<String>();
            Messages = new List<String>();
        }

        public object Clone()
        {
            var events = new List<TransmitterMonitoringEvent>();
            foreach (var item in Events)
            {
                // Each event is cloned, so changes to events in the copy do not reach this
                // instance.
                events.Add(item.Clone() as TransmitterMonitoringEvent);
            }

            var phoneNumbers = new List<String>();
            foreach (var item in PhoneNumbers)
            {
                // Strings are immutable, so adding the same references still gives an independent
                // list.
                phoneNumbers.Add(item);
            }

            var messages = new List<String>();
            foreach (var item in Messages)
            {
                messages.Add(item);
            }

            return new TransmitterMonitoringEvents
            {
                PhoneNumbers = phoneNumbers,
                Messages = messages,
                Events = events,
            };
        }
    }
}
