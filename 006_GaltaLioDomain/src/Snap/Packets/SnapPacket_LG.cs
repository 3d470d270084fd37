/*
 * Packet 'LG' that writes a device-type character; its reply starts with a device-type character
 * instead of a skipped one.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LG : SnapPacket_L
    {
        public override string Name => "LG";
        public SnapL_DeviceType DeviceType { get; set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            this.DeviceType = SnapEnumParser.CharAsDeviceType(reader.ReadChar());


            // Any byte other than '0' counts as success, and only on '0' is an error character
            // read.
            this.Result = reader.ReadByte() != (byte)'0';
            if (this.Result == false)
            {
                this.ErrorCode = SnapEnumParser.CharAsSnapError(reader.ReadChar());
            }
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            char deviceType = SnapEnumParser.DeviceTypeAsChar(this.DeviceType);
            writer.Write(deviceType);
        }
    }
}
