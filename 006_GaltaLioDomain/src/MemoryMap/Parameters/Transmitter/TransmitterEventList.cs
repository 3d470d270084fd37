/*
 * Decodes the EventList pool entry into MonitoringEventBase objects, each read as a type byte
 * followed by a number byte. Deserialize works out the event count from Length, and Serialize
 * writes the list back in the same order and layout.
 */
using System.Collections.Generic;
using System.IO;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Utils.BinaryReadersWriters;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventList : DtaParamInPoolData
    {
        public IList<MonitoringEventBase> Events { get; set; }

        public TransmitterEventList(int length)
            : base((int) TransmitterDtaParams.EventList, length)
        {
            Events = new List<MonitoringEventBase>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            // Clearing first makes a repeated read replace the list instead of appending to it.
            Events.Clear();

            // Integer division drops any trailing bytes that are too few for a whole record, and
            // those bytes are left unread.
            var eventsCount = Length / MonitoringEventBase.Length;
            for (var i = 0; i < eventsCount; i++)
            {
                var type = reader.ReadByte();
                var number = reader.ReadByte();
                var eventObject = new MonitoringEventBase(type, number);
                Events.Add(eventObject);
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            foreach (var item in Events)
            {
                // EventType is narrowed to one byte to match the single type byte that Deserialize
                // reads.
                writer.Write((byte) item.EventType);
                writer.Write(item.EventNumber);
            }
        }
    }
}
