/*
 * Packet 'Ln' with no payload beyond the base; its reply is a skipped character and a result byte,
 * where anything other than '0' counts as success.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_Ln : SnapPacket_L
    {
        public override string Name => "Ln";

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            reader.ReadChar();
            this.Result = reader.ReadByte() != (byte)'0';
        }

        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);
        }
    }
}
