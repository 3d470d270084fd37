/*
 * Parses a list of wireless devices: a count byte, then that many records, each read into a new
 * UnknownWirelessDevice.
 */
using GaltaLio.Domain.WirelessDevices;
using System.Collections.Generic;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kld : SnapPacketBase
    {
        public override string Name => "Kld";

        public ICollection<WirelessDeviceBase> WirelessDevices { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            // Each call builds a new list, so a repeated Deserialize replaces the devices instead
            // of adding to them; a count of 0 leaves the list empty, and 255 is the most.
            WirelessDevices = new List<WirelessDeviceBase>();

            base.Deserialize(reader);
			var count = reader.ReadByte();
            for (var i = 0; i < count; i++)
            {
                var device = new UnknownWirelessDevice();
                device.Deserialize(reader);
                WirelessDevices.Add(device);
            }
        }
    }
}
