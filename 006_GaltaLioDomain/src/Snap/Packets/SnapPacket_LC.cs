/*
 * Packet 'LC' whose reply payload is kept as text in Data; its request writes the sending id and
 * data joined by ':'.
 */
using System.IO;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LC : SnapPacket_L
    {
        public override string Name => "LC";
        public string Data { get; private set; }
        public int SendingId { get; set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

            // Reads one skipped character, then a result byte in which '0' means failure, then an
            // error character or, on success, one separator character; all remaining bytes become
            // Data in either case.
            reader.ReadChar();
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
            this.Data = Encoding.UTF8.GetString(readData);
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            // For example, SendingId 5 with Data 'abc' writes '5:abc'.
            writer.Write($"{this.SendingId}:{this.Data}");
        }

        public SnapPacket_LC()
        { }
        public SnapPacket_LC(string rawData)
        {
            this.Data = rawData;
            this.Result = true;
        }
    }
}
