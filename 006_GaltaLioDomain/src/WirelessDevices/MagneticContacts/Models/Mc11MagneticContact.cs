/*
 * Defines the MC-11 magnetic contact as a 433-band device with an XML record. Mc11MagneticContact
 * returns fixed catalogue values. GetXmlWirelessDevice passes the instance to XmlMc11Device for
 * its XmlWirelessDevice433 base.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.MagneticContacts.Models
{
    /// <summary>
    /// Serial numbers 34603008 to 35651583 start one above MC-10's maximum and cover 1048576
    /// numbers. The icon and controller list entries match MC-10, and the list is a fresh instance
    /// on each read.
    /// </summary>
    [WirelessDevice]
    public class Mc11MagneticContact : MagneticContact
    {
        /// <inheritdoc />
        public override string NameShortcut => "MC-11";

        /// <inheritdoc />
        public override string Name => Resource.MagneticContactWithAdditionalInput;

        /// <inheritdoc />
        public override uint SerialNumberMin => 34603008;

        /// <inheritdoc />
        public override uint SerialNumberMax => 35651583;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio433;

        /// <inheritdoc />
        public override string IconResourceName => "MC_10";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices =>
            new List<DeviceType>()
            {
                DeviceType.CPX200NW,
                DeviceType.CPX200NWB,
                DeviceType.CPX220NWB,
                DeviceType.CPX230NWB,
                DeviceType.CPX220NWB,
                DeviceType.CPX300W,
            };

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // The 433 record base matches RadioType.Radio433 above.
            return new XmlMc11Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Mc11DeviceInfo and can be overwritten.
    /// </summary>
    public class XmlMc11Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Mc11DeviceInfo";

        public XmlMc11Device()
        {
        }

        public XmlMc11Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
