/*
 * Exchanges a request for Length bytes at a 32-bit Address, and pairs each reply with the G
 * request that has the same address.
 */
using GaltaLio.Utils;
using System;
using System.IO;
using System.Linq;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_G : SnapPacketBase
	{
		public override string Name => "G";

		public static readonly byte MaxLength = 249;

		public uint Address { get; set; }
		public byte Length { get; set; }
		public string Code { get; set; }
		public byte[] ReceivedData { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Address = reader.ReadUInt32();
			// BinaryReader reads the four bytes little-endian, and the value then goes through
			// Functions.ReverseBytes before it is stored.
			Address = Functions.ReverseBytes(Address);
			Length = reader.ReadByte();
			ReceivedData = reader.ReadBytes(Length);
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// BitConverter uses host byte order, so on a little-endian host 0x12345678 goes out
			// reversed as 12 34 56 78.
			var addressBytes = BitConverter.GetBytes(Address).Reverse().ToArray();
			writer.Write(addressBytes);
			writer.Write(Length);
			// BinaryWriter writes Code with a length prefix, and a single 0 byte follows it.
			writer.Write(Code);
			writer.Write((byte)0);
		}

		public override bool MatchesSentPacket(SnapPacketBase sentPacket)
		{
			return sentPacket is SnapPacket_G other
			       && other.Address == Address;
		}
	}
}
