/*
 * Represents a device of no known model. It keeps the base binary layout, but GetXmlWirelessDevice
 * throws.
 */
using GaltaLio.Domain.Emi.Xml;
using System;

namespace GaltaLio.Domain.WirelessDevices
{
    public class UnknownWirelessDevice:WirelessDeviceBase
    {
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            throw new NotSupportedException();
        }
    }
}
