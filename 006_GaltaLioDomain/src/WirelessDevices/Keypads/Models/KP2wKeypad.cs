/*
 * Defines KP2W as a 433-band keypad with serial numbers 152043520 to 153092095, and its XML
 * record. GetXmlWirelessDevice hands the instance to XmlKp2wDevice, which forwards it to
 * XmlWirelessDevice433. The range starts one above KP1W's maximum, and CPX230NWB is the only
 * listed controller type.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Keypads.Models
{
    /// <summary>
    /// KP-2W Manipulator przewodowo-bezprzewodowy
    /// </summary>
    [WirelessDevice]
    public class Kp2wKeypad : Keypad
    {
        /// <inheritdoc />
        public override string NameShortcut => "KP2W";

        /// <inheritdoc />
        public override string Name => Resource.Keypad;

        /// <inheritdoc />
        public override uint SerialNumberMin => 152043520;

        /// <inheritdoc />
        public override uint SerialNumberMax => 153092095;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "KP1W";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { DeviceType.CPX230NWB };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Uses the 433 record base to match Radio433. The icon name KP1W is shared with the
            // KP1W model.
            return new XmlKp2wDevice(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Kp2wDeviceInfo and can be reassigned.
    /// </summary>
    public class XmlKp2wDevice : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Kp2wDeviceInfo";

        public XmlKp2wDevice()
        {
        }

        public XmlKp2wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
