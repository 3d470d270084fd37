/*
 * Decoders and encoders for the payload of a pool entry, each fixed at construction to an Index
 * and a byte Length. The integer variant reads Length / 4 values of 32 bits. The pairs variant
 * reads an Int16 count and then that many Int16 pairs. The short and string variants read exactly
 * Length bytes, holding a count and a table of offsets, then read one item at each offset through
 * BinaryReaderString.
 */
using GaltaLio.Utils.BinaryReadersWriters;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public abstract class DtaParamInPoolData : ISerializable
    {
        public int Index { get; }
        public int Length { get; }
        public object Data { get; set; }

        public DtaParamInPoolData(int index, int length)
        {
            Index = index;
            Length = length;
        }

        public abstract void Deserialize(BinaryReader reader);

        public abstract void Serialize(BinaryWriter writer);
    }

    public class DtaParamInPoolIntData : DtaParamInPoolData
    {
        public IList<uint> Values { get; set; }

        public DtaParamInPoolIntData(int index, int length) : base(index, length)
        { }

        public override void Deserialize(BinaryReader reader)
        {
            // Bytes past a multiple of four are not read: Length 10 gives two values and leaves 2
            // bytes in the stream.
            int amount = Length / 4;
            Values = new List<uint>();
            for (int i = 0; i < amount; i++)
            {
                // Bytes are reversed before BitConverter. On a little-endian host, 00 00 01 02 in
                // the stream reads as 258.
                uint value = BitConverter.ToUInt32(reader.ReadBytes(4).Reverse().ToArray(), 0);
                Values.Add(value);
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            foreach (var value in Values)
            {
                // BinaryWriter writes each uint little-endian, with no reversal step.
                writer.Write(value);
            }
        }
    }

    public class DtaParamInPoolPairsData : DtaParamInPoolData
    {
        public IList<(short permissionGroupId, short timeProfileId)> Pairs { get; set; }

        public DtaParamInPoolPairsData(int index, int length) : base(index, length)
        {
            Pairs = new List<(short permissionGroupId, short timeProfileId)>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            Pairs.Clear();
            // The count comes from the stream, not from Length, and each pair is read as two Int16
            // values.
            var amount = reader.ReadInt16();
            for (int j = 0; j < amount; j++)
            {
                var permissionGroupId = reader.ReadInt16();
                var timeProfileId = reader.ReadInt16();
                Pairs.Add((permissionGroupId, timeProfileId));
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write((short)Pairs.Count);
            foreach (var pair in Pairs)
            {
                writer.Write(pair.permissionGroupId);
                writer.Write(pair.timeProfileId);
            }
        }
    }

    public class DtaParamInPoolShortData : DtaParamInPoolData
    {
        public IList<short> Values { get; set; }

        public DtaParamInPoolShortData(int index, int length) : base(index, length)
        {
            Values = new List<short>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            Values.Clear();
            // Offsets in the table are positions inside this Length-byte buffer, counted from its
            // first byte, where the count sits.
            var bytes = reader.ReadBytes(Length);
            var number = BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0);
            var pointers = new List<int>();
            // Table entries start right after the 2-byte count and are 4 bytes apart, so entry i
            // is at 2 + 4i.
            for (int i = 0, index = 2; i < number; ++i, index += 4)
            {
                pointers.Add(BitConverter.ToInt32(bytes.Skip(index).Take(4).Reverse().ToArray(), 0));
            }
            foreach (var pointer in pointers)
            {
                // Each item gets its own stream over the rest of the buffer from its offset. An
                // offset outside the buffer makes the MemoryStream constructor throw.
                using (MemoryStream stream = new MemoryStream(bytes, pointer, bytes.Length - pointer))
                using (BinaryReaderString br = new BinaryReaderString(stream))
                {
                    var id = br.ReadInt16();
                    Values.Add(id);
                }
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            // The first item comes after the count and the offset table. Example: three values
            // give offsets 14, 16 and 18, since each value is 2 bytes.
            var pointer = 2 + Values.Count * 4;
            writer.Write((short)Values.Count);
            foreach (var id in Values)
            {
                writer.Write(pointer);
                pointer += 2;
            }
            foreach (var id in Values)
            {
                writer.Write(id);
            }
        }
    }

    public class DtaParamInPoolStrData : DtaParamInPoolData
    {
        public IList<string> Messages { get; set; }

        public DtaParamInPoolStrData(int index, int length) : base(index, length)
        {
            Messages = new List<string>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            Messages.Clear();
            var bytes = reader.ReadBytes(Length);
            var number = BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0);
            var pointers = new List<int>();
            for (int i = 0, index = 2; i < number; ++i, index += 4)
            {
                pointers.Add(BitConverter.ToInt32(bytes.Skip(index).Take(4).Reverse().ToArray(), 0));
            }
            foreach (var pointer in pointers)
            {
                using (MemoryStream stream = new MemoryStream(bytes, pointer, bytes.Length - pointer))
                using (BinaryReaderString br = new BinaryReaderString(stream))
                {
                    var msg = br.ReadString();
                    Messages.Add(msg);
                }
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            var pointer = 2 + Messages.Count * 4;
            writer.Write((short)Messages.Count);
            foreach (var msg in Messages)
            {
                writer.Write(pointer);
                // Advances by each message's UTF-8 byte count plus one byte. Example: "ab" then
                // "xyz" give offsets 10 and 13.
                pointer += Encoding.UTF8.GetBytes(msg).Length + 1;
            }
            foreach (var msg in Messages)
            {
                writer.Write(msg);
            }
        }
    }
}
