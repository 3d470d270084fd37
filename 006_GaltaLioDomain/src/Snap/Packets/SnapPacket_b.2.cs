/*
 * Writes the b packet as the name, a four-byte address and a two-byte length, both reversed to
 * most-significant-first on little-endian hosts, followed by Data; the reply is reduced to one
 * success flag.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{

   public class SnapPacket_b : SnapPacketBase
   {
      public static readonly int MaxDataSize = 249;

      public int Address { get; set; }
      
      public short Length { get; set; }

      public byte[] Data { get; set; }

      public override string Name => "b";

      public bool Result { get; private set; }

      public override void Deserialize(BinaryReader reader)
      {
         base.Deserialize(reader);

         // Only the byte 0x30, the ASCII '0', counts as failure; any other byte sets Result to
         // true.
         Result = reader.ReadByte() != 0x30 ;
      }

      public override void Serialize(BinaryWriter writer)
      {
         base.Serialize(writer);

         writer.Write(BitConverter.GetBytes(Address).Reverse().ToArray());
         writer.Write(BitConverter.GetBytes(Length).Reverse().ToArray());
         writer.Write(Data);
      }
   }
}
