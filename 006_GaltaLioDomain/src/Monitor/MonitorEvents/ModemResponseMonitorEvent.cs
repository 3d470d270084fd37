/*
 * Decodes a modem response event. The body is one reserved byte followed by a data block whose
 * size is the frame length minus 11. The debug text lists the data bytes, and the name parameters
 * pass them as a MixedValue with type and number set to zero.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    /// <summary>
    /// Event Frame internal
    /// PanelEvent(1); PanelEventInfo(1); MixedValue(data.length - 11);
    /// PanelEvent => MonitoringEventType
    /// </summary>
    public class ModemResponseMonitorEvent : MonitorEventBase
    {
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;
        public byte[] Data { get; private set; }
        public override string ImageResourceName => "Wrench";
        public override string ImageColor => "MonitorModemResponse";

        public ModemResponseMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            // Example: a frame length of 15 gives 4 response bytes to read in Deserialize.
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        public ModemResponseMonitorEvent(EventFrame eventFrame, byte[] data)
            : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            // Bytes are written as decimal values separated by spaces. Example: the bytes 65 and
            // 10 produce "ModemResponse: {Data: [65 10]}".
            var str = string.Join(" ", Data.Select(b => b.ToString()));
            return $"ModemResponse: {{Data: [{str}]}}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            // The byte is discarded so that Data holds only the response bytes.
            reader.ReadByte(); //0 => reserved for event class
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime, MonitorEventClass.ModemResponse, 0, 0, Data != null
                    ? new MixedValue(Data, true) : null);
        }
    }
}
