/*
 * Describes the GS-10 model as a 433-band detector and its XML record. Gs10Detector returns fixed
 * catalogue values. GetXmlWirelessDevice wraps the instance in XmlGs10Device, which forwards it to
 * XmlWirelessDevice433.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// The serial range ends at 68157439, one below GS-11's minimum. AvailableDevices returns a new
    /// empty list, so no controller type is listed for this model. IconResourceName is not
    /// overridden, so the inherited value applies.
    /// </summary>
    [WirelessDevice]
    public class Gs10Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GS-10";

        /// <inheritdoc />
        public override string Name => Resource.GasDetectorCO;

        /// <inheritdoc />
        public override uint SerialNumberMin => 67108864;

        /// <inheritdoc />
        public override uint SerialNumberMax => 68157439;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {

            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Wraps this model in a 433 record, which matches its RadioType.
            return new XmlGs10Device(this);
        }
    }

    /// <summary>
    /// XmlName starts as Gs10DeviceInfo on every instance and can be reassigned.
    /// </summary>
    public class XmlGs10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gs10DeviceInfo";

        public XmlGs10Device()
        {
        }

        public XmlGs10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
