/*
 * Writes Data as raw bytes after the base fields, with no length prefix; Data must not be null.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_jw : SnapPacketBase
	{
		public override string Name => "jw";

		public byte[] Data { get; set; }

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);
			writer.Write(Data);
		}
	}
}
