/*
 * Extends the wireless device XML shape with a radio id and three settings.
 */
using System.Xml.Serialization;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils.Extensions ;

namespace GaltaLio.Domain.Emi.Xml
{
	public abstract class XmlWirelessDevice868 : XmlWirelessDeviceBase
  {
    [XmlElement("RadioId")]
    public uint RadioId { get; set; }

    [XmlElement("SignalAlarmWithLED")]
    public bool SignalAlarmWithLED { get; set; }

    [XmlElement("VeryFrequentAlarms")]
    public bool VeryFrequentAlarms { get; set; }

    /// <summary>
    /// Stays -1 when it is never set or is absent from the XML.
    /// </summary>
    [XmlElement("ExternalWiredDetector")]
    public int ExternalWiredDetector { get; set; } = -1;

    protected XmlWirelessDevice868() { }
    protected XmlWirelessDevice868(WirelessDevice wirelessDevice) : base(wirelessDevice) 
    {
			// The base constructor runs first, so RadioId repeats the Sync value that SyncCounter
			// also holds in its low bits.
			RadioId = wirelessDevice.KeeloqCounter.Sync;
    }
  }
}
