/*
 * Describes the FL-10 model as a 433-band detector and pairs it with an XML record type.
 * Fl10Detector returns fixed catalogue values. GetXmlWirelessDevice hands the instance to
 * XmlFl10Device, which passes it to its base constructor and tags the record with its own XmlName.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
    /// <summary>
    /// The serial bounds 100663296 and 101711871 are 1048575 apart, so the range covers 1048576
    /// numbers when both ends count. AvailableDevices builds a new list on every read, so a caller
    /// that edits the returned list does not change later reads.
    /// </summary>
    [WirelessDevice]
    public class Fl10Detector : Detector
    {
        /// <inheritdoc />
        public override string NameShortcut => "FL-10";

        /// <inheritdoc />
        public override string Name => Resource.FloodDetector;

        /// <inheritdoc />
        public override uint SerialNumberMin => 100663296;

        /// <inheritdoc />
        public override uint SerialNumberMax => 101711871;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "MC_10";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {
                DeviceType.CPX200NWB,
                DeviceType.CPX220NWB,
                DeviceType.CPX230NWB,
                DeviceType.CPX300W
            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Radio433 models are paired with an XmlWirelessDevice433 subclass, and the 868 models
            // with XmlWirelessDevice868. A new record is built on each call.
            return new XmlFl10Device(this);
        }
    }

    /// <summary>
    /// The XmlName initializer gives each new record the name Fl10DeviceInfo, whichever constructor
    /// runs, until a caller assigns another value.
    /// </summary>
    public class XmlFl10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Fl10DeviceInfo";

        /// <summary>
        /// Builds a record with no source device; only the XmlName default is set here.
        /// </summary>
        public XmlFl10Device()
        {
        }

        public XmlFl10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
