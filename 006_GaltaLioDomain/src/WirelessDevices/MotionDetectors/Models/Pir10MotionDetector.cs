/*
 * Describes one 433 MHz motion detector model: its short name, localized name, serial range, icon
 * and listed panel types. GetXmlWirelessDevice wraps the model in XmlPir10Device, whose element
 * name is Pir10DeviceInfo.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.MotionDetectors.Models
{
    [WirelessDeviceAttribute]
    public class Pir10MotionDetector : MotionDetector
    {
        #region[public property]
        public override string NameShortcut => "PIR-10";
        public override string Name => Resource.MotionDetector;
        /// <summary>
        /// The range 0x1000000 to 0x10FFFFF covers 1,048,576 serial numbers.
        /// </summary>
        public override uint SerialNumberMin => 0x1000000;
        public override uint SerialNumberMax => 0x10FFFFF;
        public override RadioType RadioType => RadioType.Radio433;

        public override string IconResourceName => "PIR_10";

        /// <summary>
        /// A new list is built on every read, so changes a caller makes to it are not kept.
        /// </summary>
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>
        {
            DeviceType.CPX200NW,
            DeviceType.CPX200NWB,
            DeviceType.CPX220NWB,
            DeviceType.CPX230NWB,
            DeviceType.CPX300W
        };

        #endregion

        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlPir10Device(this);
    }

    public class XmlPir10Device:XmlWirelessDevice433
    {
        #region[public property]

        public override string XmlName { get; set; } = "Pir10DeviceInfo";

        #endregion

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor to create the object when
        /// reading XML.
        /// </summary>
        public XmlPir10Device()
        {
        }
        public XmlPir10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
