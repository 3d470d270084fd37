/*
 * Defines the MC-10 magnetic contact as a 433-band device with an XML record. Mc10MagneticContact
 * returns fixed catalogue values. GetXmlWirelessDevice passes the instance to XmlMc10Device, which
 * forwards it to XmlWirelessDevice433 and names the record Mc10DeviceInfo. The serial range
 * 33554432 to 34603007 holds 1048576 numbers and ends one below MC-11's minimum. The controller
 * list is built anew on each read.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.MagneticContacts.Models
{
    /// <summary>
    /// Czujnik otwarcia drzwi/okna MC-10
    /// </summary>
    [WirelessDevice]
    public class Mc10MagneticContact : MagneticContact
    {
        /// <inheritdoc />
        public override string NameShortcut => "MC-10";

        /// <inheritdoc />
        public override string Name => Resource.MagneticContact;

        /// <inheritdoc />
        public override uint SerialNumberMin => 33554432;

        /// <inheritdoc />
        public override uint SerialNumberMax => 34603007;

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
            // The 433 record base matches RadioType.Radio433. The icon name MC_10 is also used by
            // FL-10, GB-10, MD-10 and MC-11.
            return new XmlMc10Device(this);
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Mc10DeviceInfo and stays settable.
    /// </summary>
    public class XmlMc10Device : XmlWirelessDevice433
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Mc10DeviceInfo";

        /// <summary>
        /// Creates a record without a source device; only the XmlName default is set here.
        /// </summary>
        public XmlMc10Device()
        {
        }

        public XmlMc10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
