/*
 * Decodes an SMS event. The body is one reserved byte followed by a data block whose size is the
 * frame length minus 11. The name parameters carry type and number as zero and the data as a
 * MixedValue when it is present.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// PanelEvent(1); PanelEventInfo(1); MixedValue(data.length - 11);
    /// </summary>
    public class SmsMonitorEvent : MonitorEventBase
    {
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;
        public override string ImageResourceName => "MessageTextOutline";
        public override string ImageColor => "MonitorSms";
        public byte[] Data { get; private set; }

        public SmsMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Example: a frame length of 30 gives 19 data bytes.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;

            ShowOnLog = true;
            SaveToFile = true;
        }

        public SmsMonitorEvent(EventFrame eventFrame, byte[] data)
            : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"Sms";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The byte is skipped so that it does not end up in Data.
            reader.ReadByte(); //0 => reserved for event class
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // No MixedValue is built when the value constructor was given null data.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.Sms, 0, 0, Data != null
                    ? new MixedValue(Data, true) : null);
        }
    }
}
