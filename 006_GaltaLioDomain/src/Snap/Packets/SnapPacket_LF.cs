/*
 * Packet 'LF' with no payload of its own; its reply is one skipped character and a result byte,
 * and no error code is read.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LF : SnapPacket_L
    {
        public override string Name => "LF";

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
