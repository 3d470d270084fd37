/*
 * Writes a user number as hex text followed by Code, and reads back a two-hex-digit id and a
 * result character in which '1' means success.
 */
using GaltaLio.Domain.Users;
using System.Globalization;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_jd : SnapPacketBase
	{
		public override string Name => "jd";

		public string Code { get; set; }

		public short UserNumber { get; set; }

		public bool Result { get; private set; }

		public char ErrorCode { get; private set; }

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// Both strings go out with BinaryWriter's length prefix; a user number of 5 is written
			// as "05".
			writer.Write(UserNumber.ToString("X2"));
			writer.Write(Code);
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// Id.
			var id = byte.Parse(new string(reader.ReadChars(2)), NumberStyles.HexNumber);

			// The id characters are already read, so this one is the result character; byte.Parse
			// throws if those two characters are not hex.
			ErrorCode = reader.ReadChar();
			Result = ErrorCode == '1';
		}
	}
}
