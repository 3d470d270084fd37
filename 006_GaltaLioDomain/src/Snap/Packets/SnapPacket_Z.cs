using System;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
	/*
		Error:    Z – indicates that the error

		Comment: Invalid or malformed request.
	*/
	public class SnapPacket_Z : SnapPacketBase
	{
		public override string Name => "Z";  // 0x5a

		public override void Deserialize(BinaryReader reader)
		{
			// Any error packet aborts parsing by throwing, so callers must catch it to handle a
			// malformed-request reply.
			throw new InvalidOperationException();
		}
	}
}
