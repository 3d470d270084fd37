/*
 * Stores two 16-bit counters and reads or writes them as four bytes, Sync first and Resync second.
 */
using System.IO;

namespace GaltaLio.Domain.WirelessDevices
{
    public class KeeloqCounter:ISerializable
    {
        #region [public property]
        public ushort Sync { get; set; }
        public ushort Resync { get; set; }

        #endregion


        #region[public function]

        /// <summary>
        /// The read order must match Serialize, or the two counters swap places in the stream.
        /// </summary>
        public void Deserialize(BinaryReader reader)
        {
            Sync = reader.ReadUInt16();
            Resync = reader.ReadUInt16();
        }
        public void Serialize(BinaryWriter writer)
        {
            writer.Write(Sync);
            writer.Write(Resync);
        }

        #endregion

    }
}
