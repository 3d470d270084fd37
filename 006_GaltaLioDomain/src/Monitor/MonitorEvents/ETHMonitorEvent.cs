/*
 * Monitor event for Ethernet activity: one reserved byte is skipped and the rest of the frame is
 * read as data. It is shown on the log and saved to file. Its layout matches the command-arguments
 * event.
 */
using System.IO;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class ETHMonitorEvent : MonitorEventBase
    {
        /// <summary>
        /// The 10 header bytes plus the reserved byte, so a Length of 12 leaves 1 data byte.
        /// </summary>
        private const int EventFrameSizeWithoutData = 11;
        
        private readonly int _dataLength;
        public override string ImageResourceName => "EthernetCable";
        public override string ImageColor => "MonitorEthernet";
        public byte[] Data { get; private set; }

        public ETHMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        public ETHMonitorEvent(EventFrame eventFrame, byte[] data) : this(eventFrame)
        {
            Data = data;
        }
        
        public override string ToDebugString()
        {
            return $"Gprs";
        }

        public override void Deserialize(BinaryReader reader)
        {
            var reserved = reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Passes Data as a binary string under the Eth class, with type and number 0, or null
            // data when Data is null.
            return new EventNameParams(SectorNumber, EventIndex, DateTime, MonitorEventClass.Eth, 0, 0, Data == null ? null : new MixedValue(Data, true));
        }
    }
}
