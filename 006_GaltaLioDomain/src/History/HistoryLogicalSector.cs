/*
 * Parses one history sector, where a 4-byte mark decides whether page data follows. Device and
 * RawData are not filled by Deserialize.
 */
using GaltaLio.Domain.Device;
using System.IO;

namespace GaltaLio.Domain.History
{
    public class HistoryLogicalSector : ISerializable
    {
        private const uint PageMark = 0xAA5555AA;
        /// <summary>
        /// Equals the bytes read before the first entry: the 4-byte mark plus the page's two 4-byte
        /// sequence numbers.
        /// </summary>
        public const uint HeaderSize = 12;

        public HistoryPageData PageData { get; set; }
        public DeviceType Device { get; set; }
        public byte[] RawData { get; set; }

        public void Deserialize(BinaryReader reader)
        {
            // Cleared first so that a sector without the mark leaves PageData null instead of
            // keeping an earlier page.
            PageData = null;
            var mark = reader.ReadUInt32();

            if (mark == PageMark)
            {
                PageData = new HistoryPageData();
                PageData.Deserialize(reader);
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            throw new System.NotSupportedException();
        }
    }
}
