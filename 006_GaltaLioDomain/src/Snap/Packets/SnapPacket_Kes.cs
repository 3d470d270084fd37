/*
 * Adds no payload to the request and reads a status byte in which anything but ASCII '0' means
 * success; an error character follows only on failure.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kes : SnapPacketBase
    {
        public override string Name => "Kes";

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
    }
}
