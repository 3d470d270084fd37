/*
 * Sends raw Data bytes with no packet name and no acknowledgement expected; the packet is
 * write-only, so Deserialize always throws.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
   public class SnapPacket_Data : SnapPacketBase
   {
      public override bool WithAck { get; } = false;

      public byte[] Data { get; set; }

      public override string Name => "";

      public override void Deserialize(BinaryReader reader)
      {
         throw new System.InvalidOperationException();
      }

      public override void Serialize(BinaryWriter writer)
      {
         writer.Write(Data);
      }
   }
}
