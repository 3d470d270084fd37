/*
 * Parses a reply whose first byte is a status; any byte other than ASCII '0' is success and is
 * followed by a KeeloqFrameS433.
 */
using GaltaLio.Domain.WirelessDevices;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kg : SnapPacketBase
    {
        public override string Name => "Kg";

        public bool Result { get; private set; }

        public KeeloqFrameS433 KeeloqFrameS433 { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            Result = reader.ReadByte() != '0';
            if (Result)
            {
                // The frame is read only on success, so KeeloqFrameS433 stays null after a failed
                // reply.
                KeeloqFrameS433 = new KeeloqFrameS433();
                KeeloqFrameS433.Deserialize(reader);
            }
        }
    }
}
