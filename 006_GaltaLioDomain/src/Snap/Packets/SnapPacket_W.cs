/*
 * Write packet named "W"; per its header, no response follows.
 */
namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Response:   None
	 */

	public class SnapPacket_W : SnapPacketBaseWrite
	{
		public override string Name => "W";
	}
}
