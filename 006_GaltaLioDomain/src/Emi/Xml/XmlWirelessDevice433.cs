/*
 * Adds no fields to XmlWirelessDeviceBase; its constructors only pass through to the base.
 */
using System.Xml.Serialization;
using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Domain.Emi.Xml
{
  public abstract class XmlWirelessDevice433 : XmlWirelessDeviceBase
  {
    protected XmlWirelessDevice433() { }
    protected XmlWirelessDevice433(WirelessDevice wirelessDevice) : base(wirelessDevice) { }
  }
}
