/*
 * Reads one record of a history page: a guard byte, a 4-byte CRC, a 4-byte size and that many
 * payload bytes. Writing is not supported. A DataSize of 0 tells the caller to stop reading
 * entries.
 */
using System.Data;
using System.IO;

namespace GaltaLio.Domain.History
{
    public class HistoryEntry : ISerializable
    {
        private const byte GuardMark = 0xA5;
        private const byte EndMark = 0xF5;

        public uint Crc { get; set; }
        public int DataSize { get; set; }
        public byte[] EventFrame { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            // The stream is already used up, so report an empty entry and let the page loop stop.
            if (reader.BaseStream.Position >= reader.BaseStream.Length)
            {
                DataSize = 0;
                return;
            }

            try
            {
                var guardMark = reader.ReadByte();
                // The end mark returns without touching DataSize, which on a fresh entry is still
                // 0.
                if (guardMark == EndMark)
                    return;
                if (guardMark != GuardMark)
                    throw new DataException("Wrong history entry guard mark");

                Crc = reader.ReadUInt32();
                DataSize = reader.ReadInt32();
                EventFrame = reader.ReadBytes(DataSize);
            }
            catch
            {
                // Any read failure gives an empty entry. This includes the wrong-guard exception
                // thrown above and a negative size rejected by ReadBytes.
                DataSize = 0;
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            throw new System.NotSupportedException();
        }
    }
}
