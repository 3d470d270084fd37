/*
 * Locates one sector part by a 16-bit flash offset and a 16-bit length, 4 bytes on disk.
 * CreateMultiData sets the offsets counted from the sector start, header included.
 */
using GaltaLio.Domain;
using System.IO;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiDataPartDesc : ISerializable
    {
        public static byte Size { get => 4; }
        public ushort FlashOffset { get; set; }
        public ushort Length { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            FlashOffset = reader.ReadUInt16();
            Length = reader.ReadUInt16();
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(FlashOffset);
            writer.Write(Length);
        }
    }
}
