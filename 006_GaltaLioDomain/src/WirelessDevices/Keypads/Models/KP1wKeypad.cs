/*
 * Defines KP1W as a 433-band keypad with serial numbers 150994944 to 152043519, and its XML
 * record. GetXmlWirelessDevice hands the instance to XmlKp1wDevice, which forwards it to
 * XmlWirelessDevice433. The range ends one below KP2W's minimum, and CPX220NWB is the only listed
 * controller type.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Keypads.Models
{
    /// <summary>
    /// KP-1W Manipulator przewodowo-bezprzewodowy
    /// </summary>
    [WirelessDevice]
    public class Kp1wKeypad : Keypad
    {
        /// <inheritdoc />
        public override string NameShortcut => "KP1W";

        /// <inheritdoc />
        public override string Name => Resource.Keypad;

        /// <inheritdoc />
        public override uint SerialNumberMin => 150994944;

        /// <inheritdoc />
        public override uint SerialNumberMax => 152043519;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "KP1W";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { DeviceType.CPX220NWB };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Uses the 433 record base to match Radio433. SupportMultiPartitions is false for this
            // model because it is not a Kp4wKeypad.
            return new XmlKp1wDevice(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Kp1wDeviceInfo and can be reassigned.
    /// </summary>
    public class XmlKp1wDevice : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Kp1wDeviceInfo";

        public XmlKp1wDevice()
        {
        }

        public XmlKp1wDevice(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
