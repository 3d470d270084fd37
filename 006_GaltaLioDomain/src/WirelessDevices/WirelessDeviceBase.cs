/*
 * Holds the fields shared by all wireless devices and writes them as 12 bytes in order: Number,
 * SerialNumber, then the two 16-bit Keeloq counters.
 */
using System.IO;
using GaltaLio.Domain.Emi.Xml;

namespace GaltaLio.Domain.WirelessDevices
{
    public abstract class WirelessDeviceBase:ISerializable
    {
        #region [public property]

        public uint Number { get; set; }
        public uint SerialNumber { get; set; }
        public KeeloqCounter KeeloqCounter { get; set; }

        #endregion


        #region[public function]

        protected WirelessDeviceBase()
        {
            // Created here so that Deserialize can fill the counter without a null check.
            KeeloqCounter = new KeeloqCounter();
        }
        /// <summary>
        /// Virtual so subclasses can extend the layout. Serialize must write the fields in the same
        /// order this method reads them.
        /// </summary>
        public virtual void Deserialize(BinaryReader reader)
        {
            Number = reader.ReadUInt32();
            SerialNumber = reader.ReadUInt32();
            KeeloqCounter.Deserialize(reader);
        }
        public virtual void Serialize(BinaryWriter writer)
        {
            writer.Write(Number);
            writer.Write(SerialNumber);
            KeeloqCounter.Serialize(writer);
        }
        public abstract XmlWirelessDeviceBase GetXmlWirelessDevice();

        #endregion
    }
}
