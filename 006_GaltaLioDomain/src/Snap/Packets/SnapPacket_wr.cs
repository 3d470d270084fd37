using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/// <summary>
	/// Reads data from a Snap device.
	/// </summary>
	public class SnapPacket_wr : SnapPacket_w
	{
		/// <summary>
		/// Maximum size of data that can be transferred in one request
		/// </summary>
		public static byte MaxDataSize => 250;

		public override SnapPacket_wType Type => SnapPacket_wType.Read;

		public byte Index { get; set; }

		public ushort Offset { get; set; }

		public byte Length { get; set; }

		public byte[] ResultData { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// On failure nothing more is read, so Index, Offset and Length keep their request
			// values and ResultData stays null.
			if (Result)
			{
				Index = reader.ReadByte();
				// BinaryReader reads this ushort little-endian, matching how Serialize writes
				// Offset.
				Offset = reader.ReadUInt16();
				Length = reader.ReadByte();
				// Reads exactly Length bytes; a shorter stream returns fewer bytes, without an
				// exception.
				ResultData = reader.ReadBytes(Length);
			}
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// The order Index, Offset (2 bytes, little-endian), Length must match the order of the
			// fields read back in Deserialize.
			writer.Write(Index);
			writer.Write(Offset);
			writer.Write(Length);
		}
	}
}
