/*
 * Writes a user's hex Id, its own serialized record and Code in that order, then reads back a
 * two-hex-digit id and a result character in which '1' means success.
 */
using GaltaLio.Domain.Users;
using GaltaLio.Utils;
using System.Globalization;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_js : SnapPacketBase
	{
		public override string Name => "js";

		public string Code { get; set; }

		public User User { get; set; }

		public bool Result { get; private set; }

		public char ErrorCode { get; private set; }

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// User must not be null; its Id is written as at least two hex digits, with
			// BinaryWriter's length prefix.
			writer.Write(User.Id.ToString("X2"));
			User.Serialize(writer);
			writer.Write(Code);
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// Id.
			var id = byte.Parse(new string(reader.ReadChars(2)), NumberStyles.HexNumber);

			ErrorCode = reader.ReadChar();
			Result = ErrorCode == '1';
		}
	}
}
