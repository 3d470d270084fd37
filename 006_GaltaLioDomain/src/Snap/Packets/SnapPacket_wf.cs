using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Request:    w – indicates that this is request
			f – flash (0x66)
			Flag (0xFF - clear all scripts, otherwise the index of the script to clear)

		Response:   w - indicates that this is response
			f – flash (0x66)
			Result (0 – fail, 1 – all is OK)
	 */

	public class SnapPacket_wf : SnapPacket_w
	{
		/// <summary>
		/// Sent instead of Index when ClearAll is set, so a script at index 0xFF cannot be cleared
		/// on its own.
		/// </summary>
		public const byte ClearAllValue = 0xFF;

		public override SnapPacket_wType Type => SnapPacket_wType.Clear;

		public byte Index { get; set; }

		public bool ClearAll { get; set; }

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);
		}

		public override void Serialize(BinaryWriter writer)
		{
			base.Serialize(writer);

			// ClearAll takes precedence, and Index is ignored when it is set.
			if (ClearAll)
			{
				writer.Write(ClearAllValue);
				return;
			}

			writer.Write(Index);
		}
	}
}
