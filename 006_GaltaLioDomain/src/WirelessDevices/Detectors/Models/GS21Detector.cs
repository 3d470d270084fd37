/*
 * Describes the GS-21 model as a 433-band detector with an XML record. Gs21Detector returns fixed
 * catalogue values. GetXmlWirelessDevice hands the instance to XmlGs21Device, which forwards it to
 * XmlWirelessDevice433 and names the record Gs21DeviceInfo.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// Serial numbers 70254592 to 71303167 continue directly from GS-12 and stop just below GS-22.
    /// The icon name GS_21_22 is shared with GS-22. Three controller types are listed, in a list
    /// that is rebuilt on each read.
    /// </summary>
    [WirelessDevice]
    public class Gs21Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GS-21";

        /// <inheritdoc />
        public override string Name => Resource.GasDetectorMethaneCO;

        /// <inheritdoc />
        public override uint SerialNumberMin => 70254592;

        /// <inheritdoc />
        public override uint SerialNumberMax => 71303167;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "GS_21_22";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {
                DeviceType.CPX220NWB,
                DeviceType.CPX230NWB,
                DeviceType.CPX300W
            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // The 433 record base matches RadioType.Radio433 above.
            return new XmlGs21Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Gs21DeviceInfo and can be overwritten.
    /// </summary>
    public class XmlGs21Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gs21DeviceInfo";

        public XmlGs21Device()
        {
        }

        public XmlGs21Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
