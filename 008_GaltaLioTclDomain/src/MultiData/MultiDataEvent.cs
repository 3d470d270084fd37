/*
 * Event table entry of three 32-bit values written in Source, Name, Detail order, 12 bytes in all
 * as Size states. BinaryReader and BinaryWriter use little-endian order.
 */
using GaltaLio.Domain;
using System.IO;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiDataEvent : ISerializable
    {
        public uint Source { set; get; }
        public uint Name { set; get; }
        public uint Detail { set; get; }
        public static byte Size { get => 12; }

        public void Deserialize(BinaryReader reader)
        {
            Source = reader.ReadUInt32();
            Name = reader.ReadUInt32();
            Detail = reader.ReadUInt32();
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(Source);
            writer.Write(Name);
            writer.Write(Detail);
        }
    }
}
