/*
 * After the base fields, reads one byte; Result is false only for the ASCII character '0' (0x30).
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_u : SnapPacketBase
	{
		public override string Name => "u";

		public bool Result { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Result = reader.ReadByte() != '0';
		}
	}
}
