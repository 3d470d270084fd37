/*
 * Catch-all event that stores the whole body as raw bytes. The number of bytes read is the frame
 * length, taken in the constructor. The debug text lists those bytes when they exist.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;

namespace GaltaLio.Domain.Monitor.MonitorEvents
{
    public class UnknownMonitorEvent : MonitorEventBase
    {
        private readonly byte _length;

        public byte[] Data { get; private set; }

        public UnknownMonitorEvent(EventFrame eventFrame) : base(eventFrame)
        {
            SaveToFile = true;
            ShowOnLog = true;
            _length = eventFrame.Length;
        }

        public UnknownMonitorEvent(EventFrame eventFrame, byte[] data) : this(eventFrame)
        {
            Data = data;
        }

        public override string ToDebugString()
        {
            if (Data == null)
                return base.ToDebugString();

            return "UnknownEvent { Data: " + string.Join(" ", Data.Select(x => $"{x}")) + "}";
        }

        public override EventNameParams GetNameParams()
        {
            // Inside this class DateTime.Now is the static clock property, so the name uses the
            // current time rather than the decoded frame time.
            return new EventNameParams(SectorNumber, EventIndex,
                DateTime.Now, MonitorEventClass.Unknown, 0, 0, null);
        }
        
        public override void Deserialize(BinaryReader reader)
        {
            Data = reader.ReadBytes(_length);
        }
    }
}
