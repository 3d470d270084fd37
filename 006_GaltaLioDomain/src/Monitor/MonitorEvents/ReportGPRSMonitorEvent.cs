/*
 * Decodes a cellular report event. It reads a protocol byte, a counter, an event type and a
 * number, then a data block sized as the frame length minus 14. Values can also be supplied
 * directly, in which case protocol and counter are 0. Only the type and number go into the name
 * parameters; the data block is left out.
 */
using System.IO;
using GaltaLio.Domain.MonitoringEvent;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// Protocol(1); Counter(1); PanelEvent(1); PanelEventInfo(1); Data(e.g. 7 bytes);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class ReportGPRSMonitorEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        private const int EventFrameSizeWithoutData = 14;
        private readonly int _dataLength;

        public byte Protocol { get; private set; }
        public byte Counter { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }
        public byte[] Data { get; private set; }

        public override string ImageResourceName => "RadioTower";
        public override string ImageColor => "MonitorReportCellularNetwork";

        public ReportGPRSMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // The data size is computed before Deserialize. Example: a frame length of 18 gives 4
            // data bytes. A frame shorter than 14 bytes gives a negative count, and ReadBytes
            // throws.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;

            ShowOnLog = true;
            SaveToFile = true;
        }

        public ReportGPRSMonitorEvent(EventFrame eventFrame, MonitoringEventType type, byte number, byte[] data)
            : this(eventFrame)
        {
            // There is no stream, so protocol and counter are zero.
            Protocol = 0;
            Counter = 0;

            Type = type;
            Number = number;
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"ReportGPRS {{Protocol: {Protocol}, Counter: {Counter}, Type: {Type}, Number: {Number}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The read order must match the frame layout, because every field is taken by
            // position.
            Protocol = reader.ReadByte();
            Counter = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Data is not included, so the MixedValue argument is null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.ReportGprs, (byte)Type, Number, null);
        }
    }
}
