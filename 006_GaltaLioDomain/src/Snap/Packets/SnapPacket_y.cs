using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Request:    y – indicates that this is request
	 */

	/*
		Response:    y - indicates that this is response
			Results: 0 – if the values of the registers are the default values; 1 – if the registers is set.
	 */
	public class SnapPacket_y : SnapPacketBase
	{
		public override string Name => "y";

		/// <summary>
		/// Registers state (true if the registers are set, false otherwise)
		/// </summary>
		public bool Result { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// The result arrives as an ASCII digit, so '0' means the registers hold defaults.
			Result = reader.ReadByte() != '0';
		}

	}
}
