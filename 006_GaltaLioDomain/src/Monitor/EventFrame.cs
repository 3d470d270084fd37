/*
 * Reads a monitor event frame: a fixed 10-byte header followed by a payload whose size comes from
 * the header's length byte.
 */
using System.IO;

namespace GaltaLio.Domain.Monitor
{
    public class EventFrame : ISerializable
    {
        /// <summary>
        /// CRC, length, hundredths, signal, BER and class take one byte each and the seconds take
        /// four, so 6 + 4 = 10.
        /// </summary>
        public static int FrameLengthWithoutData = 10;

        public byte Crc { get; set; }
        public byte Length { get; set; }
        public uint Seconds { get; set; }
        public byte Hundreth { get; set; }
        public byte Signal { get; set; }
        public byte Ber { get; set; }
        public MonitorEventClass Class { get; set; }
        public byte[] Data { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            Crc = reader.ReadByte();
            Length = reader.ReadByte();
            Seconds = reader.ReadUInt32();
            Hundreth = reader.ReadByte();
            Signal = reader.ReadByte();
            Ber = reader.ReadByte();
            Class = (MonitorEventClass)reader.ReadByte();
            // Length counts the whole frame, so a Length of 14 leaves 4 data bytes. A Length under
            // 10 gives a negative count, and ReadBytes throws.
            Data = reader.ReadBytes(Length - FrameLengthWithoutData);
        }

        public void Serialize(BinaryWriter writer)
        {
            throw new System.NotSupportedException();
        }
    }
}
