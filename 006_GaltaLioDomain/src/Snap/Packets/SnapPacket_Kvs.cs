/*
 * Decodes a bitmap of wireless device Ids: a count byte, then that many bytes, where bit j of byte
 * i marks Id i*8+j as present.
 */
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kvs : SnapPacketBase
    {
        public override string Name => "Kvs";

        // 1 bit for each remote device Id.
        public ICollection<int> WirelessDeviceIds { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            WirelessDeviceIds = new List<int>();

            base.Deserialize(reader);

            // 256/8 = max 32 bytes of data.
			var count = reader.ReadByte();
            for (var i = 0; i < count; i++)
            {
                // 1 read = 8 bits.
                var bits = reader.ReadByte();

                for (var j = 0; j < 8; j++)
                {
                    var userFound = (bits & (1 << j)) != 0;
                    // Ids come out in ascending order; a count of 2 with bytes 0x00 and 0x03 gives
                    // Ids 8 and 9, and a count of 0 gives an empty list.
                    if (userFound) WirelessDeviceIds.Add((i * 8) + j);
                }
            }
        }
    }
}
