/*
 * Describes the GS-22 model as a 433-band detector with an XML record. Gs22Detector returns fixed
 * catalogue values. GetXmlWirelessDevice hands the instance to XmlGs22Device, which forwards it to
 * XmlWirelessDevice433 and names the record Gs22DeviceInfo.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// Serial numbers 71303168 to 72351743 start one above GS-21's maximum and cover 1048576
    /// numbers. The icon name GS_21_22 is shared with GS-21. The three controller types match
    /// GS-21's list.
    /// </summary>
    [WirelessDevice]
    public class Gs22Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GS-22";

        /// <inheritdoc />
        public override string Name => Resource.GasDetectorLPGCO;

        /// <inheritdoc />
        public override uint SerialNumberMin => 71303168;

        /// <inheritdoc />
        public override uint SerialNumberMax => 72351743;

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
            return new XmlGs22Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Gs22DeviceInfo and can be overwritten.
    /// </summary>
    public class XmlGs22Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gs22DeviceInfo";

        public XmlGs22Device()
        {
        }

        public XmlGs22Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
