/*
 * Decodes a bitmap of user Ids: bit j of byte i marks user i*8+j, so 0x03 in the first byte gives
 * users 0 and 1.
 */
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_jv : SnapPacketBase
	{
		public override string Name => "jv";

		// 1 bit for each user Id.
		public ICollection<byte> UserIds { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			UserIds = new List<byte>();

			base.Deserialize(reader);

			// 256/8 = max 32 bytes of data.
			byte count = reader.ReadByte();
			for (var i = 0; i < count; i++)
			{
				// 1 read = 8 bits.
				byte bits = reader.ReadByte();

				for (var j = 0; j < 8; j++)
				{
					bool userFound = (bits & (1 << j)) != 0;
					// The byte cast keeps Ids within 0 to 255 only while the count stays at or
					// below 32; larger positions would wrap around.
					if (userFound) UserIds.Add((byte)((i * 8) + j));
				}
			}
		}
	}
}
