/*
 * Parses a reply whose first byte is a status; any byte other than ASCII '0' is success and is
 * followed by a KeeloqFrameS868.
 */
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_KG : SnapPacketBase
    {
        public override string Name => "KG";

        public bool Result { get; private set; }

        public KeeloqFrameS868 KeeloqFrameS868 { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            Result = reader.ReadByte() != '0';
            if (Result)
            {
                // The frame is read only on success, so KeeloqFrameS868 stays null after a failed
                // reply.
                KeeloqFrameS868 = new KeeloqFrameS868();
                KeeloqFrameS868.Deserialize(reader);
            }
        }
    }
}
