/*
 * Packet 'Lr' that sends a device-type character followed by the device id as decimal text, and
 * keeps the reply payload as Data.
 */
using System.IO;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Lr : SnapPacket_L
    {
        public override string Name => "Lr";
        public SnapL_DeviceType DeviceType { get; set; } = SnapL_DeviceType.DEVICE_A;
        public string Data { get; private set; }
        public int DeviceId { get; set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            reader.ReadChar();
            this.Result = reader.ReadByte() != (byte)'0';

            // The character after the result byte is skipped whatever the result, so no error code
            // is read and any reply text after it becomes Data.
            reader.ReadChar();
            var length = reader.BaseStream.Length - reader.BaseStream.Position;
            var readData = reader.ReadBytes((int)length);
            this.Data = Encoding.UTF8.GetString(readData);
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);
            writer.Write(SnapEnumParser.DeviceTypeAsChar(this.DeviceType));
            writer.Write(this.DeviceId.ToString());
        }
    }
}
