/*
 * Packet 'LR' that requests several device ids, each optionally tagged with a mode, and keeps the
 * reply text as Data.
 */
using System.IO;
using System.Text;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_LR : SnapPacket_L
    {
        public override string Name => "LR";
        public string Data { get; private set; }

        public uint[] DevicesToReadIds { get; set; }
        public int? Mode { get; set; }

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);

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
            // On failure the error character is read instead of the separator, and the rest of the
            // reply still becomes Data.
            var length = reader.BaseStream.Length - reader.BaseStream.Position;
            var readData = reader.ReadBytes((int)length);
            this.Data = Encoding.UTF8.GetString(readData);
        }

        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);

            var index = 0;
            foreach (var singleId in this.DevicesToReadIds)
            {
                // When Mode is set it is appended to every id, e.g. ids [4, 7] with Mode 2 give
                // '4:2,7:2', and without Mode they give '4,7'. An empty array writes nothing after
                // the base data, and DevicesToReadIds must not be null.
                writer.Write($"{singleId}{(this.Mode != null ? $":{this.Mode.Value}" : $"")}");
                // The comma is left out after the id in the last position, so [4,7,4] gives
                // "4,7,4".
                if (index++ == this.DevicesToReadIds.Length - 1) break;

                writer.Write($",");
            }
        }

        public SnapPacket_LR()
        { }
        /// <summary>
        /// Builds a successful packet from data that is already known, without parsing it.
        /// </summary>
        public SnapPacket_LR(string rawData)
        {
            this.Data = rawData;
            this.Result = true;
        }
    }
}
