using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Request:	w – indicates that this is request
			s – save (0x73)
			index

		Response:	w - indicates that this is response
			s – save (0x73)
			result (0 – fail, 1 – all is OK)
	 */

	public class SnapPacket_ws : SnapPacket_w
	{
		public override SnapPacket_wType Type => SnapPacket_wType.Save;

		public byte Index { get; set; }

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// The script slot to save; the response only carries the success flag read by the base
			// class.
			writer.Write(Index);
		}
	}
}
