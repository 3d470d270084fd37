/*
 * Also named "u", but Result is false only when the byte read is ASCII 'a' (0x61).
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_u1 : SnapPacketBase
	{
		public override string Name => "u";

		public bool Result { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Result = reader.ReadByte() != 'a';
		}
	}
}
