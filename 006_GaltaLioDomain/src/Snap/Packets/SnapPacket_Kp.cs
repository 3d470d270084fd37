using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kp : SnapPacketBase
    {
        public override string Name => "Kp";

        // KP either returns an existing frame or waits for new frames, and in the latter case it should not be cancelled.
        public override bool Cancellable { get; set; }

        public bool Result { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            // Any byte other than ASCII '0' is success. Nothing further is read.
            Result = reader.ReadByte() != '0';
        }
    }
}
