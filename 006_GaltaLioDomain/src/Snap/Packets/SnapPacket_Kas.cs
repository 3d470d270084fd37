/*
 * Writes three fields of a wireless device and reads a status byte back, with an error character
 * only when that byte is ASCII '0'.
 */
using GaltaLio.Domain.WirelessDevices;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_Kas : SnapPacketBase
	{
		public override string Name => "Kas";

		public WirelessDeviceBase WirelessDevice { get; set; }

		public bool Result { get; private set; }

		public char ErrorCode { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Result = reader.ReadByte() != '0';
			if (!Result)
			{
				ErrorCode = reader.ReadChar();
			}
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// The request holds only the number, the serial number and the counter's own
			// serialized form, in that order, and not the device's full record.
			writer.Write(WirelessDevice.Number);
			writer.Write(WirelessDevice.SerialNumber);
			WirelessDevice.KeeloqCounter.Serialize(writer);
		}
	}
}
