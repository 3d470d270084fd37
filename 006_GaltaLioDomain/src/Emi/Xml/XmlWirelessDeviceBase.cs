/*
 * Shared XML shape for wireless devices: serial, line number and a combined sync counter. Values
 * are copied from a WirelessDevice, or left at their defaults for deserialization.
 */
using System;
using System.Xml.Serialization;
using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Domain.Emi.Xml
{
  [Serializable]
  public abstract class XmlWirelessDeviceBase
  {
    public abstract string XmlName { get; set; }

    [XmlElement("Sn")]
    public uint SerialNumber { get; set; }

    [XmlElement("LineNum")]
    public uint LineNumber { get; set; }

    [XmlElement("SyncCounter")]
    public uint SyncCounter { get; set; }

		[XmlIgnore]
    public virtual string[] XmlCompatibilityNames { get; set; }

    protected XmlWirelessDeviceBase() {
      XmlCompatibilityNames = null;
    }
		
    protected XmlWirelessDeviceBase(WirelessDevice wirelessDevice)
    {
      LineNumber = wirelessDevice.Number;
      SerialNumber = wirelessDevice.SerialNumber;
      // Puts Resync in the high 16 bits and ORs Sync in unshifted. For example, Resync 2 and Sync
      // 16 give 0x00020010, which is 131088.
      SyncCounter = ((uint)wirelessDevice.KeeloqCounter.Resync << 16) | wirelessDevice.KeeloqCounter.Sync;
      XmlCompatibilityNames = null;
    }
  }
}
