/*
 * Monitor event for command arguments. After the frame header it skips one reserved byte and reads
 * the rest of the frame as raw data. It is shown on the log and saved to file.
 */
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class CmdArgsMonitorEvent : MonitorEventBase
    {
        /// <summary>
        /// The 10-byte frame header plus the reserved byte, so a frame Length of 20 leaves 9 data
        /// bytes.
        /// </summary>
        private const int EventFrameSizeWithoutData = 11;

        private readonly int _dataLength;
        public override string ImageResourceName => "FormatListBulleted";
        public override string ImageColor => "MonitorCommandArgs";
        public byte[] Data { get; private set; }

        public CmdArgsMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        /// <summary>
        /// Builds the event from given bytes without reading a stream.
        /// </summary>
        public CmdArgsMonitorEvent(EventFrame eventFrame, byte[] data) : this(eventFrame)
        {
            Data = data;
        }
        
        public override string ToDebugString()
        {
            return $"CmdArgs";
        }

        public override void Deserialize(BinaryReader reader)
        {
            var reserved = reader.ReadByte();

            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Passes Data as a binary string, with type and number 0; null Data gives null data.
            return new EventNameParams(SectorNumber, EventIndex, DateTime, MonitorEventClass.CmdArgs, 0, 0, Data == null ? null : new MixedValue(Data, true));
        }
    }
}
