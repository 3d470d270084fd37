/*
 * Packet 'LL' that sends a device type and one device id, and reads back a device type, a result
 * and a comma-separated id list.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LL : SnapPacket_L
    {
        public override string Name => "LL";
        public SnapL_DeviceType DeviceType { get; set; }
        public uint[] DevicesIds { get; set; }
        public uint SendingDeviceId { get; set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);
            this.DeviceType = SnapEnumParser.CharAsDeviceType(reader.ReadChar());

            this.Result = reader.ReadByte() != (byte)'0';
            if (this.Result == false)
            {
                this.ErrorCode = SnapEnumParser.CharAsSnapError(reader.ReadChar());
            }
            else
            {
                reader.ReadChar();
            }

            var length = reader.BaseStream.Length - reader.BaseStream.Position;
            var readData = reader.ReadBytes((int)length);
            // The text is cut at the first NUL and split on commas with empty entries dropped;
            // each entry that fails uint parsing becomes 0, e.g. '4,,x,12\0tail' gives [4, 0, 12].
            var stringIDs = Encoding.UTF8.GetString(readData).Split(new char[] { '\0' })[0].Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            this.DevicesIds = stringIDs.Select(e => uint.TryParse(e, out var val) ? val : 0).ToArray();
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            char deviceType = SnapEnumParser.DeviceTypeAsChar(this.DeviceType);
            writer.Write(deviceType);

            // DevicesIds is not written; only the sending id goes out, as decimal text.
            writer.Write(this.SendingDeviceId.ToString());
        }
    }
}
