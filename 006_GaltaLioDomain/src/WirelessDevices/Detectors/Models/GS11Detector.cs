/*
 * Describes the GS-11 model as a 433-band detector with an XML record. Gs11Detector returns fixed
 * values, and GetXmlWirelessDevice passes the instance to XmlGs11Device for its
 * XmlWirelessDevice433 base.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// 68157440 is GS-10's maximum plus one, and 69206015 is GS-12's minimum minus one, so the
    /// three ranges join without a gap. The controller list is a new empty list on each read, and
    /// the icon is inherited.
    /// </summary>
    [WirelessDevice]
    public class Gs11Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GS-11";

        /// <inheritdoc />
        public override string Name => Resource.GasDetectorMethane;

        /// <inheritdoc />
        public override uint SerialNumberMin => 68157440;

        /// <inheritdoc />
        public override uint SerialNumberMax => 69206015;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Builds a 433 record from this instance, which matches Radio433.
            return new XmlGs11Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults to Gs11DeviceInfo on each instance.
    /// </summary>
    public class XmlGs11Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gs11DeviceInfo";

        public XmlGs11Device()
        {
        }

        public XmlGs11Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
