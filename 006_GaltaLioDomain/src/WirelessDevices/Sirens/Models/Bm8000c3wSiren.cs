/*
 * Describes the BM8000PLB-C3W siren, an 868 MHz model that also stores a count of emergency
 * buttons. That count is carried into clones through ExtendedClone and into the XML form.
 * XmlBm8000c3wDevice adds an OutputNumber element, taken from the device's Keeloq Resync counter.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Sirens.Models
{
    [WirelessDeviceAttribute]
    public class Bm8000c3wSiren : Siren,ISirenWithEmergencyButtons, IExtendedCloneable
    {
        #region[public property]

        public override string NameShortcut => "BM8000PLB-C3W";
        public override string Name => Resource.Siren;
        /// <summary>
        /// The range 890000000 to 899999999 covers 10,000,000 serials.
        /// </summary>
        public override uint SerialNumberMin => 890000000;
        public override uint SerialNumberMax => 899999999;

        public override RadioType RadioType => RadioType.Radio868;

        public override string IconResourceName => "BM8000";
        #endregion

        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>{DeviceType.CPX300W,DeviceType.CPX230NWB};
        public int EmergencyButtons { get; set; }

        public override XmlWirelessDeviceBase GetXmlWirelessDevice()=> new XmlBm8000c3wDevice(this);

        /// <summary>
        /// Clone calls this on the new copy and passes the original, so EmergencyButtons flows from
        /// the original into the copy. The argument must be a Bm8000c3wSiren, or src is null and
        /// the read throws.
        /// </summary>
        public object ExtendedClone(object usingElement)
        {
            Bm8000c3wSiren src = usingElement as Bm8000c3wSiren;
            EmergencyButtons = src.EmergencyButtons;
            return src;
        }
    }

    public class XmlBm8000c3wDevice : XmlWirelessDevice868
    {
        #region[public property]
        [XmlElement("OutputNumber")]
        public uint OutputNumber { get; set; }

        [XmlElement("EmergencyButtons")]
        public int EmergencyButtons { get; set; }

        public override string XmlName { get; set; } = "Bm8000c3wDeviceInfo";

        #endregion

        public XmlBm8000c3wDevice()
        {
        }
        /// <summary>
        /// The device must implement ISirenWithEmergencyButtons, or the cast yields null and the
        /// read throws. OutputNumber is taken from the Keeloq Resync counter, which is a 16-bit
        /// value widened to uint.
        /// </summary>
        public XmlBm8000c3wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
            OutputNumber = wirelessDevice.KeeloqCounter.Resync;
            EmergencyButtons = (wirelessDevice as ISirenWithEmergencyButtons).EmergencyButtons;
        }
    }
}
