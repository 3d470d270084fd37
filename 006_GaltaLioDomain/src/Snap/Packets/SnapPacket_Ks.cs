using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Ks : SnapPacketBase
    {
        public override string Name => "Ks";

        public bool Result { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            // Any byte other than ASCII '0' is success.
            Result = reader.ReadByte() != '0';
        }
    }
}
