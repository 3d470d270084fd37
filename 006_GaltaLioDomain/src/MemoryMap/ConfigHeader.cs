/*
 * Reads and writes the fixed part of a configuration header: five 32-bit fields followed by one
 * SectionRange per ParamType value. The byte-array overload wraps the data in
 * BinaryReaderBigEndian. The stream methods use whatever reader or writer the caller supplies, so
 * byte order on write is the caller's choice.
 */
using System;
using System.Collections.Generic;
using System.IO;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Utils.BinaryReadersWriters;
using Newtonsoft.Json;

namespace GaltaLio.Domain.MemoryMap
{
    [Serializable]
    public class ConfigHeader : ISerializable
    {
        public static readonly int ConstLength = 128;

        public uint Crc32 { get; set; }
        public uint Version { get; set; }
        public uint PoolAddressBegin { get; set; }
        public uint PoolAddressEnd { get; set; }
        public uint Reserved { get; set; }
        public ICollection<SectionRange> SectionRanges { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            Crc32 = reader.ReadUInt32();
            Version = reader.ReadUInt32();
            PoolAddressBegin = reader.ReadUInt32();
            PoolAddressEnd = reader.ReadUInt32();
            Reserved = reader.ReadUInt32();

            SectionRanges = new List<SectionRange>();
            // The number of ranges read comes from the count of ParamType values, not from a
            // stored count, so adding a ParamType changes how many bytes a header consumes.
            // Serialize, by contrast, writes however many ranges the collection holds.
            for (int i = 0; i < Enum.GetValues(typeof(ParamType)).Length; i++)
            {
                SectionRange range = new SectionRange();
                range.Deserialize(reader);
                SectionRanges.Add(range);
            }
        }

        public void Deserialize(byte[] bytes)
        {
            using (MemoryStream ms = new MemoryStream(bytes))
            {
                using (BinaryReader reader = new BinaryReaderBigEndian(ms))
                {
                    Deserialize(reader);
                }
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(Crc32);
            writer.Write(Version);
            writer.Write(PoolAddressBegin);
            writer.Write(PoolAddressEnd);
            writer.Write(Reserved);
            foreach (SectionRange range in SectionRanges)
            {
                range.Serialize(writer);
            }
        }
    }
}
