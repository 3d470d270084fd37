/*
 * Monitor event for a communication step: one byte selects the communication event type, and the
 * remaining frame bytes are raw data. It is shown on the log and saved to file. It exposes its
 * type through ICommunicationEventType, which LogEvent writes into the CSV type column.
 */
using System.IO;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Monitor.MonitorEvents.Utils;
using GaltaLio.Utils;


namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class CommunicationMonitorEvent : MonitorEventBase, ICommunicationEventType
    {
        /// <summary>
        /// The 10-byte frame header plus the type byte, so a Length of 15 leaves 4 data bytes.
        /// </summary>
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;

        public byte Index { get; private set; }
        public Monitoring.MonitoringEvent.CommunicationEventType Type { get; private set; }
        public byte[] Data { get; private set; }

        public override string ImageResourceName => "ServerNetwork";
        public override string ImageColor => "MonitorCommunication";

        public CommunicationMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
            ShowOnLog = true;
            SaveToFile = true;
        }

        public CommunicationMonitorEvent(EventFrame eventFrame, Monitoring.MonitoringEvent.CommunicationEventType type, byte[] data) : this(eventFrame)
        {
            // Index is never read from the stream; only this constructor assigns it, and always to
            // 0.
            Index = 0;
            Type = type;
            Data = data;    
        }

        public override string ToDebugString()
        {
            return $"Communication: {{Index: {Index}, Type: {Type}}}, Data: {Converters.ToUTF8String(Data)}";
        }

        public override void Deserialize(BinaryReader reader)
        {
            Type = (Monitoring.MonitoringEvent.CommunicationEventType)reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Type is passed as the name's type byte and the number is 0. Data becomes a binary
            // string when present.
            return new EventNameParams(SectorNumber, EventIndex, DateTime, MonitorEventClass.Communication, (byte)Type, 0, Data == null ? null : new MixedValue(Data, true));
        }
    }
}
