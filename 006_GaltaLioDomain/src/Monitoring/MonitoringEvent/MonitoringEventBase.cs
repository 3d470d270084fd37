/*
 * Identifies a monitoring event by a type byte and a number byte, and packs them into a 16-bit Id
 * with the type in the high byte. The ushort constructor unpacks such an Id, CompareTo orders
 * events by it, and Equals compares the two parts directly.
 */
using System;
using GaltaLio.Domain.MonitoringEvent;

using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitoring.MonitoringEvent
{
    public class MonitoringEventBase: IEquatable<MonitoringEventBase>, IComparable<MonitoringEventBase>
    {
        public static readonly int Length = 2;        // size of id

        public MonitoringEventBase()
        {
            EventType = MonitoringEventType.InputArm;
            EventNumber = 0;
        }

        public MonitoringEventType EventType { get; set; }
        public  byte EventTypeByte
        { 
            get { return (byte)EventType; }
            set {
                try
                {
                    EventType = (MonitoringEventType)value;
                }
                catch(Exception)
                {
                    EventType = MonitoringEventType.InputArm;
                }
            }
        }
        public byte EventNumber { get; set; }


        public MonitoringEventBase(MonitoringEventType eventType, byte eventNumber)
        {
            EventType = eventType;
            EventNumber = eventNumber;
        }

        public MonitoringEventBase(byte eventTypeByte, byte eventNumber)
        {
            EventTypeByte = eventTypeByte;
            EventNumber = eventNumber;
        }

        public MonitoringEventBase(ushort eventId)
        {
            // Splits an Id back into its bytes as the inverse of Id: 0x0305 gives type byte 3 and
            // number 5.
            EventTypeByte = (byte)((eventId >> 8) & 0xFF);
            EventNumber = (byte)(eventId & 0xFF);
        }

        public bool Equals(MonitoringEventBase other)
        {
            return EventType == other.EventType && EventNumber == other.EventNumber;
        }

        public int CompareTo(MonitoringEventBase other)
        {
            // Because the type sits in the high byte, events sort by type first and then by number
            // within a type.
            return Id.CompareTo(other.Id);
        }

        public ushort Id
        {
            // Example: type byte 3 and number 5 give (3 << 8) | 5 = 0x0305, which is 773.
            get { return (ushort)((EventTypeByte << 8) | EventNumber); }
        }

        public static ushort GetId(byte eventType, byte eventNumber)
        {
            return (ushort)((eventType << 8) | eventNumber);
        }
        public static ushort GetId(MonitoringEventType eventType, byte eventNumber)
        {
            return (ushort)(((byte)eventType << 8) | eventNumber);
        }

        public override string ToString()
        {
            // Prints both parts in decimal, so that event shows as 3-5.
            return string.Format("{0}-{1}", EventTypeByte, EventNumber);
        }

    }
}
