/*
 * Decodes an SMS report event made of exactly four bytes: protocol, counter, event type and
 * number. There is no data block, so the frame length is not used. The value constructor supplies
 * type and number and sets protocol and counter to 0. The name parameters carry the type and
 * number with no MixedValue.
 */
using System.IO;
using GaltaLio.Domain.MonitoringEvent;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// Protocol(1); Counter(1); PanelEvent(1); PanelEventInfo(1);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class ReportSMSMonitorEvent : MonitorEventBase, IMonitorEventInfo, IMonitorEventType, IMonitorEventNumber
    {
        public byte Protocol { get; private set; }
        public byte Counter { get; private set; }
        public MonitoringEventType Type { get; private set; }
        public byte Number { get; private set; }

        public override string ImageResourceName => "MessageTextOutline";
        public override string ImageColor => "MonitorReportSms";

        public ReportSMSMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            ShowOnLog = true;
            SaveToFile = true;
        }

        public ReportSMSMonitorEvent(EventFrame eventFrame, MonitoringEventType type, byte number)
            : this(eventFrame)
        {
            // Events built from values have no protocol or counter, so both start at 0.
            Protocol = 0;
            Counter = 0;

            Type = type;
            Number = number;
        }

        public override string ToDebugString()
        {
            return $"ReportSMS {{Protocol: {Protocol}, Counter: {Counter}, Type: {Type}, Number: {Number}}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // Reads exactly four bytes in frame order. Nothing follows them in this body.
            Protocol = reader.ReadByte();
            Counter = reader.ReadByte();
            Type = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
        }

        public override EventNameParams GetNameParams()
        {
            // There is no data, so the MixedValue argument is null.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.ReportSms, (byte)Type, Number, null);
        }
    }
}
