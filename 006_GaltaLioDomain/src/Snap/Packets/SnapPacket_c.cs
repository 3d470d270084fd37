/*
 * Gives the memory-map packet format of SnapPacketBaseWrite the name c.
 */
namespace GaltaLio.Domain.Snap.Packets
{
   public class SnapPacket_c : SnapPacketBaseWrite
   {
      public override string Name => "c";
   }
}
