/*
 * Describes the MD-10 model as a 433-band detector with an XML record. Md10Detector returns fixed
 * catalogue values. GetXmlWirelessDevice passes the instance to XmlMd10Device, which forwards it
 * to XmlWirelessDevice433 and names the record Md10DeviceInfo.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// Serial bounds 117440512 to 118489087 give 1048576 numbers with both ends counted. The icon
    /// is MC_10, and only CPX230NWB and CPX300W are listed, in a new list on each read.
    /// </summary>
    [WirelessDevice]
    public class Md10Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "MD-10";

        /// <inheritdoc />
        public override string Name => Resource.TiltAndMovementSensor;

        /// <inheritdoc />
        public override uint SerialNumberMin => 117440512;

        /// <inheritdoc />
        public override uint SerialNumberMax => 118489087;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "MC_10";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {
                DeviceType.CPX230NWB,
                DeviceType.CPX300W
            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // The 433 record base matches RadioType.Radio433 above.
            return new XmlMd10Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Md10DeviceInfo.
    /// </summary>
    public class XmlMd10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Md10DeviceInfo";

        public XmlMd10Device()
        {
        }

        public XmlMd10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
