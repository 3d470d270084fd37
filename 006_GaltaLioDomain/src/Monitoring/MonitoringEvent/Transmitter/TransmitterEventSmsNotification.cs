/*
 * Pairs a phone-number index with a message index for one SMS notification of a transmitter event;
 * Clone returns a new instance with both values copied.
 */
#region Using Directives

using System;

#endregion

namespace GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter
{
    public class TransmitterEventSmsNotification : ICloneable
    {
        public Int16 PhoneNumberIndex { get; set; }
        public Int16 MessageIndex { get; set; }

        public object Clone()
        {
            return new TransmitterEventSmsNotification
            {
                PhoneNumberIndex = this.PhoneNumberIndex,
                MessageIndex = this.MessageIndex
            };
        }
    }
}
