using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Request:    w – indicates that this is request
			w – write (0x77)
			index
			offset
			length
			data

		Response:    w - indicates that this is response
			w – write (0x77)
			result (0 – fail, 1 – all is OK)

		Comment: Up to 250 bytes of data per request.
	 */

	public class SnapPacket_ww : SnapPacket_w
	{
		/// <summary>
		/// Maximum size of data that can be transferred in one request
		/// </summary>
		public static byte MaxDataSize => 250;

		public override SnapPacket_wType Type => SnapPacket_wType.Write;

		public byte Index { get; set; }

		public ushort Offset { get; set; }

		public byte Length { get; set; }

		public byte[] Data { get; set; }

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			writer.Write(Index);
			writer.Write(Offset);
			// Length is written separately from Data, so it must equal Data.Length and stay at or
			// below MaxDataSize.
			writer.Write(Length);
			// Writes the raw array with no length prefix; a null Data throws here.
			writer.Write(Data);
		}
	}
}
