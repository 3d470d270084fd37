/*
 * Packet 'LD' that writes a comma-joined id list and reads back only a result and, on failure, an
 * error code.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LD : SnapPacket_L
    {
        public override string Name => "LD";
        public int[] DevicesToRemoveIds { get; set; }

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

            // For example, [3, 8] gives '3,8'; DevicesToRemoveIds must be set before this runs,
            // because joining a null array throws.
            var idsString = string.Join(",", DevicesToRemoveIds);
            writer.Write(idsString);
        }
    }
}
