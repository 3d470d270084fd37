/*
 * Decodes a WiFi report event. The body is protocol, counter, event type and number, followed by a
 * data block whose size is the frame length minus 14. The value constructor fills type, number and
 * data, and leaves protocol and counter at 0. The name parameters pass the type and number, and
 * leave out the data.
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
    public class ReportWIFIMonitorEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        private const int EventFrameSizeWithoutData = 14;
        private readonly int _dataLength;

        public byte Protocol { get; private set; }
        public byte Counter { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }
        public byte[] Data { get; private set; }

        public override string ImageResourceName => "Wifi";
        public override string ImageColor => "MonitorReportWifi";

        public ReportWIFIMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Example: a frame length of 14 gives an empty data block, and a length of 21 gives 7
            // bytes.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;

            ShowOnLog = true;
            SaveToFile = true;
        }

        public ReportWIFIMonitorEvent(EventFrame eventFrame, MonitoringEventType type, byte number, byte[] data)
            : this(eventFrame)
        {
            // Protocol and counter have no source without a stream, so they are set to 0.
            Protocol = 0;
            Counter = 0;

            Type = type;
            Number = number;
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"ReportWIFI {{Protocol: {Protocol}, Counter: {Counter}, Type: {Type}, Number: {Number}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The fields are read by position in frame order, with the data block last.
            Protocol = reader.ReadByte();
            Counter = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // The data block is not forwarded; the MixedValue argument is null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.ReportWifi, (byte)Type, Number, null);
        }
    }
}
