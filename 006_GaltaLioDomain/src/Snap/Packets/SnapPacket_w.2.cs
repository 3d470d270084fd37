/*
 * Abstract base for "w" packets. Serializing appends the subtype byte from Type after the base
 * fields. Deserializing reads one result byte, where only ASCII '0' gives a false Result.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public abstract class SnapPacket_w : SnapPacketBase
	{
		public override string Name => "w";

		/// <summary>
		/// Result of the request: false - fail, true - success.
		/// </summary>
		public bool Result { get; private set; }

		public abstract SnapPacket_wType Type { get; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			Result = reader.ReadByte() != '0';
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			writer.Write((byte)Type);
		}
	}
}
