/*
 * Decodes an event from a wireless device: index, event type, number and a single signal-level
 * byte. The body always has exactly four bytes, so the frame length is not used here. The raw
 * signal level is stored as it arrives, and it is capped at 100 each time it is read. The same
 * capped value goes into the name parameters as a one-byte MixedValue.
 */
using System;
using GaltaLio.Domain.MonitoringEvent;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// EventIndex(1); PanelEvent(1); PanelEventInfo(1); SignalLevel(1)
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class EventWirelessInputEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        /// <summary>
        /// Upper bound applied by the SignalLevel getter. The setter stores the raw byte unchanged.
        /// </summary>
        private byte MAX_VALUE = 100;
        private byte _signalLevel;
        public byte Index { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }
        public byte SignalLevel
        {
            get
            {
                // Example: a stored 130 reads as 100, and a stored 57 reads as 57.
                return Math.Min(_signalLevel, MAX_VALUE);
            }
            private set { _signalLevel = value; }
        }

        public override string ImageResourceName => "RouterWireless";
        public override string ImageColor => "MonitorEventFromTheWirelessDevice";
        
        public EventWirelessInputEvent(EventFrame eventFrame) : base(eventFrame)
        {
            ShowOnLog = true;
            SaveToFile = true;
        }

        public EventWirelessInputEvent(EventFrame eventFrame, MonitoringEventType type, 
            byte number, byte signalLevel)
            : this(eventFrame)
        {
            // Events built from values have no stream index, so Index is 0.
            Index = 0;
            Type = type;
            Number = number;
            SignalLevel = signalLevel;
        }

        public override string ToDebugString()
        {
            return $"Wireless event {{Index: {Index}, Type: {Type}, Number: {Number}, SignalLevel: {SignalLevel}}}";
        }

        public override void Deserialize(System.IO.BinaryReader reader)
        {
            // Four fixed bytes in frame order. Reading more or fewer would shift whatever the
            // caller reads next from the same reader.
            Index = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            SignalLevel = reader.ReadByte();
        }

        public override EventNameParams GetNameParams()
        {
            // The one-byte array holds the capped signal level, not the raw byte.
            return new EventNameParams(SectorNumber, EventIndex, DateTime, 
                MonitorEventClass.WirelessInputEvent, (byte)Type, Number, new MixedValue(new[] { SignalLevel }));
        }
    }
}
