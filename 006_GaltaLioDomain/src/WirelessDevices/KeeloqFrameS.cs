/*
 * Decodes a 13-byte received frame into properties: an encrypted word, a decrypted word, a fixed
 * word and a status byte. The two subclasses differ only in how many bits of the fixed word form
 * the serial number. Frames can be read from a stream but not written back.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.WirelessDevices
{
    public class KeeloqFrameS433 : KeeloqFrameSBase
    {
        /// <summary>
        /// Keeps the low 28 bits, so a Fixed word of 0x31234567 yields serial 0x1234567.
        /// </summary>
        public override uint SerialNumber { get { return Fixed & 0xFFFFFFF; } }
    }

    public class KeeloqFrameS868 : KeeloqFrameSBase
    {
        public override uint SerialNumber {get { return Fixed & 0xFFFFFFFF; } }
    }
    public abstract class KeeloqFrameSBase:ISerializable
    {
        #region [public property]

        public abstract uint SerialNumber { get; }
        public uint Encrypted { get; set; } = 0;
        public uint Decrypted { get; set; } = 0;
        public uint Fixed { get; set; } = 0;
        public byte Status { get; set; } = 0;

        /// <summary>
        /// Takes the low 16 bits of the decrypted word, so 0x00AB1234 gives 0x1234.
        /// </summary>
        public ushort Sync{get { return (ushort)(Decrypted & 0xFFFF); }}
        public ushort ReSync { get { return (ushort)(Decrypted & 0xFFFF); } }
        #endregion


        #region[public function]

        public void Deserialize(BinaryReader reader)
        {
            Encrypted = reader.ReadUInt32();
            Decrypted = reader.ReadUInt32();
            Fixed = reader.ReadUInt32();
            Status = reader.ReadByte();
        }
        public void Serialize(BinaryWriter writer)
        {
            throw new NotSupportedException();
        }
        #endregion

    }


}
