/*
 * Reads and writes a list of monitoring event records, prefixed by a 16-bit count and a 16-bit
 * record size.
 */
using System;
using System.IO;
using System.Collections.Generic;

namespace GaltaLio.Domain.MonitoringEvent
{
    public class CpxMonitoringEvents : ISerializable
    {
        public UInt16 EventCount { get; set; } 
        public UInt16 EventSize { get; set; }

        public List<CpxMonitoringEvent> Events { get; set; } 


        public CpxMonitoringEvents()
        {
            EventSize = 8;
            Events = new List<CpxMonitoringEvent>();
        }

        public void Deserialize(BinaryReader reader)
        {
            EventCount = reader.ReadUInt16();
            // EventSize is stored but not used to step through the records, since each record
            // reads its own 8 bytes; a count of zero yields an empty list.
            EventSize = reader.ReadUInt16();
            Events = new List<CpxMonitoringEvent>();
            for (int i = 0;  i < EventCount; i++)
            {
                CpxMonitoringEvent eventItem = new CpxMonitoringEvent();
                eventItem.Deserialize(reader);
                Events.Add(eventItem);
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            // EventCount is written as held and is not taken from Events.Count, so it must equal
            // the list length for Deserialize to read the same records back.
            writer.Write(EventCount);
            writer.Write(EventSize);
            foreach(CpxMonitoringEvent EventItem in Events)
            {
                EventItem.Serialize(writer);
            }
        }

        void DumpList(string msg)
        {
        }
    }
}
