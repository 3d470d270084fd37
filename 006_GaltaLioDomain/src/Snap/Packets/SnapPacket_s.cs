/*
 * After the base fields, reads one byte; any nonzero byte, including ASCII '0' (0x30), makes
 * Result true.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_s : SnapPacketBase
	{
		public override string Name => "s";

		public bool Result { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Result = reader.ReadByte() != 0;
		}
	}
}
