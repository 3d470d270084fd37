/*
 * Parses a history page header, then reads its entries in order through HistoryEntry. Reading
 * stops at the first entry that reports DataSize 0.
 */
using System.Collections.Generic;
using System.Data;
using System.IO;
namespace GaltaLio.Domain.History
{
    public class HistoryPageData : ISerializable
    {
        public int SequentialNumber { get; set; }
        public int SequentialNumberNegated { get; set; }
        public ICollection<HistoryEntry> HistoryEntries { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            SequentialNumber = reader.ReadInt32();
            SequentialNumberNegated = reader.ReadInt32();

            // The second number must be the bitwise complement of the first; for example, 5 pairs
            // with -6. A mismatch throws, and no entries are read.
            if (SequentialNumber != ~SequentialNumberNegated)
                throw new DataException("Wrong history page sequential number");

            HistoryEntries = new List<HistoryEntry>();
            while (true)
            {
                var historyEntry = new HistoryEntry();
                historyEntry.Deserialize(reader);
                // Zero means end of stream, end mark or read error, so the empty entry is never
                // added.
                if (historyEntry.DataSize == 0)
                    break;

                HistoryEntries.Add(historyEntry);
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            throw new System.NotSupportedException();
        }
    }
}
