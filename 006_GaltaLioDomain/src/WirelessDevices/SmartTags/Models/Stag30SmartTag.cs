/*
 * Describes the STAG-30 smart tag, an 868 MHz model for CPX300W panels. Its XML form,
 * XmlStag30Device, adds a UserId element filled from the tag's Keeloq Resync counter.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.SmartTags.Models
{
    [WirelessDeviceAttribute]
    public class Stag30SmartTag : SmartTag
    {
        public override string NameShortcut => "STAG-30";
        public override string Name => Resource.SmartTagMarker;
        /// <summary>
        /// The range 810000000 to 819999999 spans 10,000,000 serials and sits just below the RC-30
        /// range.
        /// </summary>
        public override uint SerialNumberMin => 810000000;
        public override uint SerialNumberMax => 819999999;

        public override RadioType RadioType => RadioType.Radio868;

        public override string IconResourceName => "STAG_30";
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType> { DeviceType.CPX300W };
        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlStag30Device(this);
    }


    public class XmlStag30Device : XmlWirelessDevice868
    {
        #region[public property]
        [XmlElement("UserId")]
        public uint UserId { get; set; }

        public override string XmlName { get; set; } = "Stag30DeviceInfo";

        #endregion



        /// <summary>
        /// XmlSerializer calls this parameterless constructor; UserId then stays 0 unless the XML
        /// sets it.
        /// </summary>
        public XmlStag30Device()
        {
        }
        /// <summary>
        /// The 16-bit Resync counter is widened into the 32-bit UserId.
        /// </summary>
        public XmlStag30Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
            UserId =wirelessDevice.KeeloqCounter.Resync;
        }
    }
}
