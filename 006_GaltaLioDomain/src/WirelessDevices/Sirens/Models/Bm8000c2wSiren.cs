/*
 * Describes the BM8000PLB-C2W siren, a 433 MHz model listed only for CPX230NWB panels. Its XML
 * form, XmlBm8000c2wDevice, uses the element name Bm8000c2wDeviceInfo and also lists a
 * compatibility name.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Sirens.Models
{
    [WirelessDeviceAttribute]
    public class Bm8000c2wSiren:Siren
    {
        #region[public property]

        public override string NameShortcut =>  "BM8000PLB-C2W";
        public override string Name => Resource.Siren;
        /// <summary>
        /// The decimal limits equal 0x9900000 to 0x99FFFFF, a block of 1,048,576 serials.
        /// </summary>
        public override uint SerialNumberMin => 160432128;
        public override uint SerialNumberMax => 161480703;

        public override RadioType RadioType => RadioType.Radio433;

        public override string IconResourceName => "BM8000";

        #endregion
        /// <summary>
        /// A single-entry list, created anew on each read.
        /// </summary>
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType> { DeviceType.CPX230NWB};

        public override XmlWirelessDeviceBase GetXmlWirelessDevice()=> new XmlBm8000c2wDevice(this);

    }
    
    public class XmlBm8000c2wDevice : XmlWirelessDevice433
    {
        #region[public property]

        /// <summary>
        /// Declares Bm8000wDeviceInfo as a compatibility name alongside XmlName.
        /// </summary>
        public override string[] XmlCompatibilityNames => new []{"Bm8000wDeviceInfo"};

        public override string XmlName { get; set; } = "Bm8000c2wDeviceInfo";

        #endregion

        /// <summary>
        /// Needed so XmlSerializer can create the object when reading.
        /// </summary>
        public XmlBm8000c2wDevice()
        {
        }
        public XmlBm8000c2wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
