/*
 * Describes a 16-byte record made of two header addresses, a flags word and a CRC, handled as four
 * 32-bit values in that order. Each value passes through ReverseBytes on both read and write, so
 * the two directions mirror each other. LengthWithoutCrc covers the first twelve bytes, which come
 * before Crc32. The CRC is only stored and copied here; nothing in this class computes or checks
 * it.
 */
using System.IO;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap
{
    public class ConfigChoice : ISerializable
    {
        public static byte Length = 16;
        public static byte LengthWithoutCrc = 12;

        public uint PrimaryConfigHeaderAddress { get; set; }
        public uint SecondaryConfigHeaderAddress { get; set; }
        public uint Flags { get; set; }
        public bool IsEncoded
        {
            // IsEncoded reads and writes bit 0 of Flags through the CheckBitmask and SetBitmask
            // helpers.
            get => Flags.CheckBitmask(IsEncodedMask);
            set => Flags = Flags.SetBitmask(IsEncodedMask, value);
        }
        public static uint IsEncodedMask = 0b0000_0001;
        public uint Crc32 { get; set; }

        public ConfigChoice()
        {
            PrimaryConfigHeaderAddress = 0;
            SecondaryConfigHeaderAddress = 0;
            Flags = 0;
        }

        public void Deserialize(BinaryReader reader)
        {
            PrimaryConfigHeaderAddress = reader.ReadUInt32().ReverseBytes();
            SecondaryConfigHeaderAddress = reader.ReadUInt32().ReverseBytes();
            Flags = reader.ReadUInt32().ReverseBytes();
            Crc32 = reader.ReadUInt32().ReverseBytes();
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(PrimaryConfigHeaderAddress.ReverseBytes());
            writer.Write(SecondaryConfigHeaderAddress.ReverseBytes());
            writer.Write(Flags.ReverseBytes());
            writer.Write(Crc32.ReverseBytes());
        }

        public byte[] ToBytes()
        {
            // The writer is disposed before ToArray so all four writes are flushed.
            // MemoryStream.ToArray still works after the stream is closed, and the result matches
            // Length.
            using (MemoryStream ms = new MemoryStream())
            {
                using (BinaryWriter writer = new BinaryWriter(ms))
                {
                    Serialize(writer);
                }

                return ms.ToArray();
            }
        }
    }
}
