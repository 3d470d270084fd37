/*
 * Builds the B packet, which sends the name, an offset byte, a length byte and the Data bytes, and
 * reads back only an offset and a length.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
   public class SnapPacket_B : SnapPacketBase
   {
      public byte Offset { get; set; }

      public byte Length { get; set; }

      public byte[] Data { get; set; }

      public override string Name => "B";

      public override void Deserialize(BinaryReader reader)
      {
         base.Deserialize(reader);

         Offset = reader.ReadByte();
         Length = reader.ReadByte();
      }

      public override void Serialize(BinaryWriter writer)
      {
         base.Serialize(writer);

         writer.Write(Offset);
         writer.Write(Length);
         // Data is written at its full length with no prefix, and BinaryWriter throws
         // ArgumentNullException if it is null.
         writer.Write(Data);
      }
   }
}
