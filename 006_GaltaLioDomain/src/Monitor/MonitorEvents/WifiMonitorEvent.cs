/*
 * Decodes a WiFi event. The body is one reserved byte followed by a data block of the frame length
 * minus 11 bytes. The name parameters carry type and number as zero and the data as a MixedValue
 * when it is present.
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
    public class WifiMonitorEvent : MonitorEventBase
    {
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;
        public override string ImageResourceName => "Wifi";
        public override string ImageColor => "MonitorWifi";
        public byte[] Data { get; private set; }

        public WifiMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Example: a frame length of 11 gives an empty data block.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;

            ShowOnLog = true;
            SaveToFile = true;
        }

        public WifiMonitorEvent(EventFrame eventFrame, byte[] data)
            : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"Wifi";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The byte is consumed so that Data starts at the payload.
            reader.ReadByte(); //0 => reserved for event class
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // No MixedValue is built when the value constructor supplied null data.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.WiFi, 0, 0, Data != null
                    ? new MixedValue(Data, true) : null);
        }
    }
}
