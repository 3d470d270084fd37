/*
 * Describes the 433 MHz PIR-11 motion detector model with its serial range, localized name, icon
 * and panel types. It creates an XmlPir11Device, written under the element name Pir11DeviceInfo.
 */
using GaltaLio.Domain.Device;
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.MotionDetectors.Models
{
    [WirelessDeviceAttribute]
    public class Pir11MotionDetector:MotionDetector
    {
        #region[public property]
        public override string NameShortcut => "PIR-11";
        public override string Name => Resource.MotionDetectorPET;
        /// <summary>
        /// Serials 0x1100000 to 0x11FFFFF form a block of 1,048,576 that follows directly after the
        /// PIR-10 block.
        /// </summary>
        public override uint SerialNumberMin => 0x1100000;
        public override uint SerialNumberMax => 0x11FFFFF;
        public override RadioType RadioType =>RadioType.Radio433;
        
        public override string IconResourceName => "PIR_10";

        /// <summary>
        /// Each access returns a fresh list of five panel types, so callers cannot change the
        /// stored set.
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
        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlPir11Device(this);
    }

    public class XmlPir11Device : XmlWirelessDevice433
    {
        #region[public property]

        public override string XmlName { get; set; } = "Pir11DeviceInfo";
        #endregion

        /// <summary>
        /// This empty constructor is what XmlSerializer calls when it rebuilds the object from XML.
        /// </summary>
        public XmlPir11Device()
        {
        }
        public XmlPir11Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
