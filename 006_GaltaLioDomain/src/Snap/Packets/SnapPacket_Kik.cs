/*
 * Asks for one wireless device by Id, sent as hex text, and fills WirelessDevice from the reply
 * when the result character is '1'.
 */
using GaltaLio.Domain.WirelessDevices;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Kik : SnapPacketBase
    {
        public override string Name => "Kik";
        public int Id { get; set; }
        public WirelessDeviceBase WirelessDevice { get; private set; }

        public char ResultCode { get; private set; }

        public override void Deserialize(BinaryReader reader)
        {
            // This object is created before parsing, so WirelessDevice is never null after
            // Deserialize, even when no device data follows.
            WirelessDevice = new UnknownWirelessDevice();
            base.Deserialize(reader);
            // skip 1.1
            reader.ReadInt16();
            ResultCode = reader.ReadChar();
            if (ResultCode == '1')
            {
                WirelessDevice.Deserialize(reader);
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);
            // X2 on an int gives at least two hex digits, so 10 becomes "0A", while -1 becomes
            // "FFFFFFFF"; the string gets a length prefix and a 0 byte follows it.
            var id = Id.ToString("X2");
            writer.Write(id);
            writer.Write((byte)0);
        }
    }
}
