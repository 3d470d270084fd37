/*
 * Describes the GS-12 model as a 433-band detector with an XML record. Gs12Detector returns fixed
 * values, and GetXmlWirelessDevice passes the instance to XmlGs12Device for its
 * XmlWirelessDevice433 base.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// The range 69206016 to 70254591 starts one above GS-11's maximum and ends one below GS-21's
    /// minimum. The controller list is empty on every read, and no icon override is given.
    /// </summary>
    [WirelessDevice]
    public class Gs12Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GS-12";

        /// <inheritdoc />
        public override string Name => Resource.GasDetectorLPG;

        /// <inheritdoc />
        public override uint SerialNumberMin => 69206016;

        /// <inheritdoc />
        public override uint SerialNumberMax => 70254591;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Builds a 433 record from this instance, which matches Radio433.
            return new XmlGs12Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults to Gs12DeviceInfo on each instance.
    /// </summary>
    public class XmlGs12Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gs12DeviceInfo";

        public XmlGs12Device()
        {
        }

        public XmlGs12Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
