/*
 * Header at the start of each sector. It holds a stage byte, sector index, part-descriptor size, a
 * reserved byte, part count, data length and data CRC, 12 bytes in all. One 4-byte descriptor per
 * part follows. A cleared stage ends reading after the first byte.
 */
using GaltaLio.Domain;
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiDataHeader : ISerializable
    {
        public enum StageMark
        {
            Clear = 0xFF,
            Collecting = 0xAD,
            Valid = 0xA9
        }

        public StageMark Stage { set; get; }
        public byte SectorIndex { set; get; }
        public byte PartDescSize { set; get; }
        public byte Reserved { set; get; }
        public ushort PartsCount { set; get; }
        public ushort DataLength { set; get; }
        public uint DataCrc { set; get; }

        public ICollection<MultiDataPartDesc> PartsDesc { get; set; }
        public static ushort SizeWithoutPartsDesc { get => 12; }

        /// <summary>
        /// Calculates size of current header depending on the number of parts descriptors
        /// </summary>
        public ushort Size { get => (ushort)(SizeWithoutPartsDesc + MultiDataPartDesc.Size * (PartsDesc?.Count ?? 0)); }

        /// <summary>
        /// When false, Deserialize reads only the fixed 12 bytes and leaves PartsDesc as it was,
        /// which is null for a new header.
        /// </summary>
        private readonly bool _deserializePartsDesc;

        public MultiDataHeader(bool deserializePartsDesc = true)
        {
            _deserializePartsDesc = deserializePartsDesc;
        }

        public void Deserialize(BinaryReader reader)
        {
            Stage = (StageMark)reader.ReadByte();
            // A Clear sector reads one byte and keeps every other field at its default, with
            // PartsDesc null.
            if (Stage == StageMark.Clear)
                return;

            SectorIndex = reader.ReadByte();
            PartDescSize = reader.ReadByte();
            Reserved = reader.ReadByte();
            PartsCount = reader.ReadUInt16();
            DataLength = reader.ReadUInt16();
            DataCrc = reader.ReadUInt32();

            if (_deserializePartsDesc)
            {
                // PartsCount decides how many 4-byte descriptors follow. For example, 3 parts read
                // 12 more bytes, which makes Size 24.
                PartsDesc = new List<MultiDataPartDesc>(PartsCount);
                for (int index = 0; index < PartsCount; index++)
                {
                    var desc = new MultiDataPartDesc();
                    desc.Deserialize(reader);
                    PartsDesc.Add(desc);
                }
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write((byte)Stage);
            writer.Write(SectorIndex);
            writer.Write(PartDescSize);
            writer.Write(Reserved);
            writer.Write(PartsCount);
            writer.Write(DataLength);
            writer.Write(DataCrc);

            // PartsCount is written as stored and the list as it holds, so the two must agree for
            // Deserialize to read back the same layout.
            foreach (var partDesc in PartsDesc)
            {
                partDesc.Serialize(writer);
            }
        }
    }
}
