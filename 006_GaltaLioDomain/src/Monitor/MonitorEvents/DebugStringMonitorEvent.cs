/*
 * Monitor event carrying a debug string: a level byte followed by the rest of the frame as bytes.
 * Unlike the sibling events, its constructor does not set ShowOnLog or SaveToFile.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class DebugStringMonitorEvent : MonitorEventBase
    {
        /// <summary>
        /// The 10 header bytes plus the level byte read in Deserialize.
        /// </summary>
        private const int EventFrameSizeWithoutData = 11;
        private readonly int _dataLength;

        public byte Level { get; protected set; }
        public byte[] Data { get; protected set; }

        public DebugStringMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            _dataLength = eventFrame.Length - EventFrameSizeWithoutData;
        }
        
        public DebugStringMonitorEvent(EventFrame eventFrame, byte[] data) : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            return $"DebugString {{Level: {Level}}}";
        }
        
        public override void Deserialize(BinaryReader reader)
        {
            Level = reader.ReadByte();
            Data = reader.ReadBytes(_dataLength);
        }

        public override EventNameParams GetNameParams()
        {
            // Level is not passed on. Only the text bytes are, as a binary string, or null data
            // when Data is null.
            return new EventNameParams(SectorNumber, EventIndex, DateTime, MonitorEventClass.DebugString, 0, 0, Data == null ? null : new MixedValue(Data, true));
        }
    }
}
