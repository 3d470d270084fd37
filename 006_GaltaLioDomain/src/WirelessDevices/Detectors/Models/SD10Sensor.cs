/*
 * Describes the SD-10 model as a 433-band detector with an XML record. Sd10Detector returns fixed
 * catalogue values. GetXmlWirelessDevice hands the instance to XmlSd10Device, which forwards it to
 * XmlWirelessDevice433 and names the record Sd10DeviceInfo.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// Serial bounds 83886080 to 84935655 hold 1048576 numbers. The icon is SD_20. Five controller
    /// types are listed, from CPX200NW through CPX300W, and the list is built anew on each read, so
    /// edits to it are not kept.
    /// </summary>
    [WirelessDevice]
    public class Sd10Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "SD-10";

        /// <inheritdoc />
        public override string Name => Resource.SmokeDetector;

        /// <inheritdoc />
        public override uint SerialNumberMin => 83886080;

        /// <inheritdoc />
        public override uint SerialNumberMax => 84934655;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "SD_20";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {
                DeviceType.CPX200NW, 
                DeviceType.CPX200NWB, 
                DeviceType.CPX220NWB, 
                DeviceType.CPX230NWB,
                DeviceType.CPX300W
            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // The 433 record base matches RadioType.Radio433 above.
            return new XmlSd10Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Sd10DeviceInfo and remains settable.
    /// </summary>
    public class XmlSd10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Sd10DeviceInfo";

        public XmlSd10Device()
        {
        }

        public XmlSd10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
