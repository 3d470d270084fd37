/*
 * Packet 'Lu' that sends a device-type character, DEVICE_h by default, and reads a skipped
 * character, a result byte and, on '0', an error character.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Lu : SnapPacket_L
    {
        public override string Name => "Lu";
        public SnapL_DeviceType DeviceType { get; set; } = SnapL_DeviceType.DEVICE_h;

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            reader.ReadChar();
            this.Result = reader.ReadByte() != (byte)'0';
            if (this.Result == false)
            {
                this.ErrorCode = SnapEnumParser.CharAsSnapError(reader.ReadChar());
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            writer.Write(SnapEnumParser.DeviceTypeAsChar(this.DeviceType));
        }
    }
}
