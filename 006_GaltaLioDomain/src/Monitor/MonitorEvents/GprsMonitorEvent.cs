/*
 * Decodes a cellular network event. The body is one reserved byte followed by a data block sized
 * from the frame. The name parameters carry type and number as zero, and the data block as a
 * MixedValue when it is present.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// PanelEvent(1); PanelEventInfo(1); MixedValue(data.length - 11);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class GprsMonitorEvent : MonitorEventBase
    {
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;
        public override string ImageResourceName => "RadioTower";
        public override string ImageColor => "MonitorCellularNetwork";
        public byte[] Data { get; private set; }

        public GprsMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // The data block is the frame length minus 11. Example: a frame length of 20 gives 9
            // data bytes.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        public GprsMonitorEvent(EventFrame eventFrame, byte[] data)
            : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"Gprs";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The byte is read and discarded, so Data starts right after it.
            reader.ReadByte(); //0 => reserved for event class
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Data is null only when the value constructor was given null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.Gprs, 0, 0, Data != null
                    ? new MixedValue(Data, true) : null);
        }
    }
}
