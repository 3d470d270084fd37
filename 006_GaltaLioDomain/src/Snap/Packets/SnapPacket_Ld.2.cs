/*
 * Packet 'Ld' that sends a device-type character, DEVICE_A unless changed, and reads only a
 * skipped character and a result byte, so no error code is read on failure.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Ld : SnapPacket_L
    {
        public override string Name => "Ld";
        public SnapL_DeviceType DeviceType { get; set; } = SnapL_DeviceType.DEVICE_A;

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            reader.ReadChar();
            this.Result = reader.ReadByte() != (byte)'0';
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            writer.Write(SnapEnumParser.DeviceTypeAsChar(this.DeviceType));
        }
    }
}
