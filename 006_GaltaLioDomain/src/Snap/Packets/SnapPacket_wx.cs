/*
 * Run-scene "w" request; SceneName is written with BinaryWriter's length-prefixed string format
 * after the subtype byte.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	public class SnapPacket_wx : SnapPacket_w
	{
		public override SnapPacket_wType Type => SnapPacket_wType.RunScene;

		public string SceneName { get; set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			writer.Write(SceneName);
		}
	}
}
