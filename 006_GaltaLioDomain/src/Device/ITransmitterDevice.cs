/*
 * Extends IDevice with settable collections of partitions, connection channel profiles and SMS
 * test messages, plus monitoring events.
 */
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.Profile;
using System.Collections.Generic;

namespace GaltaLio.Domain.Device
{
    public interface ITransmitterDevice : IDevice
    {
        ICollection<TransmitterPartition> Partitions { get; set; }
        ICollection<ConnectionChannelProfile> ConnectionChannelProfiles { get; set; }
        /// <summary>
        /// ICpxDevice has a MonitoringEvents property of another type, so a class implementing both
        /// interfaces must implement one of them explicitly.
        /// </summary>
        TransmitterMonitoringEvents MonitoringEvents { get; set; }
        ICollection<TransmitterEventSmsNotification> SmsTestMessages { get; set; }
    }
}
