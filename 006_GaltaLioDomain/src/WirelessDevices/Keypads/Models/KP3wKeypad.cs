/*
 * Defines KP3W as an 868-band keypad with an XML record. Its serial range, 830000000 to 839999999,
 * is a decimal block of ten million numbers rather than the binary-sized blocks of the 433 models.
 * GetXmlWirelessDevice passes the instance to XmlKp3wDevice, which forwards it to
 * XmlWirelessDevice868. CPX300W is the only listed controller.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Keypads.Models
{
    /// <summary>
    /// KP-3W Manipulator przewodowo-bezprzewodowy
    /// </summary>
    [WirelessDevice]
    public class Kp3wKeypad : Keypad
    {
        /// <inheritdoc />
        public override string NameShortcut => "KP3W";

        /// <inheritdoc />
        public override string Name => Resource.FiveButtonsKeypadWithLCD;

        /// <inheritdoc />
        public override uint SerialNumberMin => 830000000;

        /// <inheritdoc />
        public override uint SerialNumberMax => 839999999;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio868;

        /// <inheritdoc />
        public override string IconResourceName => "KP3W";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { DeviceType.CPX300W };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Radio868 requires the 868 record base, unlike the 433 keypads KP1W and KP2W.
            return new XmlKp3wDevice(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Kp3wDeviceInfo and can be reassigned.
    /// </summary>
    public class XmlKp3wDevice : XmlWirelessDevice868
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Kp3wDeviceInfo";

        public XmlKp3wDevice()
        {
        }

        public XmlKp3wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
