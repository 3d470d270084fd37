/*
 * Describes the GB-10 model as a 433-band detector with an XML record type. Gb10Detector returns
 * fixed catalogue values. GetXmlWirelessDevice passes the instance to XmlGb10Device, which
 * forwards it to XmlWirelessDevice433 and names the record Gb10DeviceInfo.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// Serial bounds 134217728 to 135266303 give 1048576 numbers with both ends counted. Only
    /// CPX230NWB and CPX300W are listed, in a list that is rebuilt on each read.
    /// </summary>
    [WirelessDevice]
    public class Gb10Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "GB-10";

        /// <inheritdoc />
        public override string Name => Resource.GlassBreakDetector;

        /// <inheritdoc />
        public override uint SerialNumberMin => 134217728;

        /// <inheritdoc />
        public override uint SerialNumberMax => 135266303;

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
            // The record type derives from XmlWirelessDevice433, which matches RadioType.Radio433
            // above.
            return new XmlGb10Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Gb10DeviceInfo and stays settable.
    /// </summary>
    public class XmlGb10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Gb10DeviceInfo";

        public XmlGb10Device()
        {
        }

        public XmlGb10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
