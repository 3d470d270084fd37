/*
 * Decodes a general panel event frame into an index, an event type, a number and a data tail of
 * variable length, and turns the result into name parameters for display. The constructor that
 * takes only the frame fixes how many tail bytes Deserialize will read: the frame length minus 13.
 * The second constructor fills the same properties from given values, so no stream is needed. The
 * event is marked for both the log and the file.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using GaltaLio.Domain.MonitoringEvent;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// EventIndex(1); PanelEvent(1); PanelEventInfo(1); MixedValue(data.length - 13);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class EventMonitorEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        private const int EventFrameSizeWithoutData = 13;
        private readonly int _mixValueDataLength;
        public override string ImageResourceName => "InformationOutline";
        public override string ImageColor => "MonitorEvent";
        public byte Index { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }
        public byte[] Data { get; private set; }

        public EventMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Works out the tail size once, before Deserialize runs. Example: a frame length of 16
            // gives 3 data bytes. A length below 13 gives a negative count, and
            // BinaryReader.ReadBytes throws on a negative count.
            _mixValueDataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        public EventMonitorEvent(EventFrame eventFrame, MonitoringEventType type, 
            byte number, byte[] data)
            : this(eventFrame)
        {
            // Events built from values have no stream index, so Index is set to 0.
            Index = 0;
            Type = type;
            Number = number;
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"Event {{Index: {Index}, Type: {Type}, Number: {Number}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The reads follow the frame layout in order: index, type, number, then the tail.
            // ReadBytes returns fewer bytes if the stream ends early.
            Index = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            Data = reader.ReadBytes(_mixValueDataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Data is null only when the value constructor was given null, and then no MixedValue
            // is built.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.Event, (byte)Type, Number, Data != null 
                    ? new MixedValue(Data) : null);
        }
    }
}
