/*
 * Reads a count byte, then that many raw bytes; ReadBytes returns fewer at end of stream, and
 * since Data is an array, Add on it throws.
 */
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_jr : SnapPacketBase
	{
		public override string Name => "jr";

		public ICollection<byte> Data { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			byte count = reader.ReadByte();
			Data = reader.ReadBytes(count);
		}
	}
}
