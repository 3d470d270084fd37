/*
 * Reads a reply of an offset byte, a length byte and that many characters, and writes a request of
 * just the offset and length after the base fields.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_E : SnapPacketBase
	{
		public override string Name => "E";

		public byte Offset { get; set; }
		public byte Length { get; set; }
		public char[] Data { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Offset = reader.ReadByte();
			Length = reader.ReadByte();
			// Length decides how many characters are read, so a length of 0 gives an empty Data
			// array.
			Data = reader.ReadChars(Length);
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// Data is not written here; a request carries only these two bytes.
			writer.Write(Offset);
			writer.Write(Length);
		}
	}
}
