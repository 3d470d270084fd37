/*
 * Holds a Begin and End pair that serializes as two Int32 values, Begin first, 8 bytes in all, and
 * reads back in the same order.
 */
using Newtonsoft.Json;
using System.IO;

namespace GaltaLio.Domain.MemoryMap
{
    public class SectionRange : ISerializable
    {
        public int Begin { get; set; }
        public int End { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            Begin = reader.ReadInt32();
            End = reader.ReadInt32();
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(Begin);
            writer.Write(End);
        }
    }
}
