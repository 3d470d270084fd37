/*
 * Requests a user by Id and Code; when the reply's result character is '1', it parses a User and
 * gives it the two-hex-digit id from the reply.
 */
using GaltaLio.Domain.Users;
using GaltaLio.Utils;
using System.Globalization;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_jg : SnapPacketBase
	{
		public override string Name => "jg";

		public byte Id { get; set; }
		public string Code { get; set; }

		public User User { get; private set; }

		public char ErrorCode { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// Id.
			var id = byte.Parse(new string(reader.ReadChars(2)), NumberStyles.HexNumber);

			var error = reader.ReadChar();
			// On any other character ErrorCode keeps that character and User stays null.
			if (error != '1')
			{
				ErrorCode = error;
				return;
			}

			User = new User();
			User.Deserialize(reader);
			// This is set after User.Deserialize, so the id from the start of the reply overrides
			// anything the user record set.
			User.Id = id;
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			writer.Write(Converters.ToHexString(Id));
			writer.Write(Code);
		}
	}
}
