/*
 * Defines KP4W as an 868-band keypad with an XML record. Its serial range, 840000000 to 849999999,
 * starts one above KP3W's maximum. GetXmlWirelessDevice passes the instance to XmlKp4wDevice for
 * its XmlWirelessDevice868 base. Of the keypad models here, this is the only one for which
 * Keypad.SupportMultiPartitions returns true.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Keypads.Models
{
    /// <summary>
    /// KP-4W Manipulator przewodowo-bezprzewodowy
    /// </summary>
    [WirelessDevice]
    public class Kp4wKeypad : Keypad
    {
        /// <inheritdoc />
        public override string NameShortcut => "KP4W";

        /// <inheritdoc />
        public override string Name => Resource.SixteenButtonsKeypadWithLCD;

        /// <inheritdoc />
        public override uint SerialNumberMin => 840000000;

        /// <inheritdoc />
        public override uint SerialNumberMax => 849999999;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio868;

        /// <inheritdoc />
        public override string IconResourceName => "KP4W";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { DeviceType.CPX300W };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Radio868 requires the 868 record base. The controller list holds only CPX300W and is
            // rebuilt on each read.
            return new XmlKp4wDevice(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Kp4wDeviceInfo and can be reassigned.
    /// </summary>
    public class XmlKp4wDevice : XmlWirelessDevice868
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Kp4wDeviceInfo";

        public XmlKp4wDevice()
        {
        }

        public XmlKp4wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
