/*
 * Decodes an Ethernet report event: protocol, counter, event type, number, then a data block. The
 * data block size is the frame length minus 14, and it is fixed when the event is constructed. The
 * value constructor sets the same fields without a stream, with protocol and counter at 0. The
 * name parameters carry the type and number but no data.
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
    public class ReportETHMonitorEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        private const int EventFrameSizeWithoutData = 14;
        private readonly int _dataLength;

        public byte Protocol { get; private set; }
        public byte Counter { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }
        public byte[] Data { get; private set; }

        public override string ImageResourceName => "EthernetCable";
        public override string ImageColor => "MonitorReportEthernet";

        public ReportETHMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Example: a frame length of 21 gives the 7 data bytes shown in the layout above.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;

            ShowOnLog = true;
            SaveToFile = true;
        }

        public ReportETHMonitorEvent(EventFrame eventFrame, MonitoringEventType type, byte number, byte[] data)
            : this(eventFrame)
        {
            // Events built from values have no protocol or counter, so both are 0.
            Protocol = 0;
            Counter = 0;

            Type = type;
            Number = number;
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"ReportETH {{Protocol: {Protocol}, Counter: {Counter}, Type: {Type}, Number: {Number}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // Four header bytes in frame order, then the data block.
            Protocol = reader.ReadByte();
            Counter = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Data is read but is not passed on, so the MixedValue argument is null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.ReportEth, (byte)Type, Number, null);
        }
    }
}
