using GaltaLio.Tcl.Domain.MultiData;
using GaltaLio.Utils;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Request:    w – indicates that this is request
			i - info (0x69)

		Response:	w - indicates that packet is response
			i – info (0x69)
			Size of a single block. (16-bit hex number in ASCII)
			Size of one script. (16-bit hex number in ASCII)
			Number of scripts. (8-bit hex number in ASCII)
			The flag of valid test scripts. (32-bit hex number in ASCII)
	 */

	public class SnapPacket_wi : SnapPacket_w
	{
		public override SnapPacket_wType Type => SnapPacket_wType.GetInfo;

		/// <summary>
		/// Hides the boolean base Result, so code holding a SnapPacket_w reference still sees the
		/// success flag, not this info.
		/// </summary>
		public new MultiDataInfo Result { get; private set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			// The field widths are ASCII hex digits: 4 chars give 16 bits, 2 give 8 bits and 8
			// give 32 bits, so 18 chars follow the result byte.
			string blockSize = new string(reader.ReadChars(4));
			string scriptSize = new string(reader.ReadChars(4));
			string scriptCount = new string(reader.ReadChars(2));
			// Each bit is taken to flag one script slot; with a 32-bit vector only slots 0 to 31
			// can be represented.
			string bitVector = new string(reader.ReadChars(8));

			Result = new MultiDataInfo
			{
				SectorSize = Converters.HexToUShort(blockSize),
				MaxScriptSize = Converters.HexToUShort(scriptSize),
				MaxScriptsCount = Converters.HexToByte(scriptCount),
				ValidScriptsBitvector = Converters.HexToUInt(bitVector)
			};
		}
	}
}
