/*
 * Packet 'LW' that sends a writing id and data joined by ':', e.g. 9 and 'xyz' give '9:xyz'; it
 * reads back a result and, on failure, an error code.
 */
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LW : SnapPacket_L
    {
        public override string Name => "LW";
        public string SendingData { get; set; }
        public int WritingId { get; set; }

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
        
            writer.Write($"{this.WritingId}:{this.SendingData}");
        }
    }
}
