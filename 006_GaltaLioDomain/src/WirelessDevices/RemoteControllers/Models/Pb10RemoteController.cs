/*
 * Describes the PB-10 emergency button, a 433 MHz remote with no listed panel types and a single
 * default function, Alarm. Its XML form is XmlPb10Device with the element name Pb10DeviceInfo.
 */
using GaltaLio.Domain.Device;
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Utils;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.RemoteControllers.Models
{
    [WirelessDeviceAttribute]
    public class Pb10RemoteController : RemoteController
    {
        #region[public property]

        public override string NameShortcut => "PB-10";
        public override string Name => Resource.EmergencyButton;
        /// <summary>
        /// Serials from 0x3200000 through 0x32FFFFF, 1,048,576 in all.
        /// </summary>
        public override uint SerialNumberMin => 0x3200000;
        public override uint SerialNumberMax => 0x32FFFFF;

        public override RadioType RadioType => RadioType.Radio433;

        /// <summary>
        /// Returns an empty list, so no panel type is listed for this model.
        /// </summary>
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>();
        public override Dictionary<DeviceType, UniversalValue[]> ButtonsDefaultFunctions
        {
            get
            {
                // Only DeviceType.None is set, so the lookup returns the one-entry array holding
                // Alarm whatever panel type is asked for.
                var result = new Dictionary<DeviceType, UniversalValue[]>();
                result[DeviceType.None] = new[] { ButtonFunction.Alarm };
                return result;
            }
        }
        #endregion

        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlPb10Device(this);
    }
    public class XmlPb10Device : XmlWirelessDevice433
    {
        #region[public property]

        public override string XmlName { get; set; } = "Pb10DeviceInfo";

        #endregion

        /// <summary>
        /// The parameterless constructor is for XmlSerializer when it reads this element.
        /// </summary>
        public XmlPb10Device()
        {
        }
        public XmlPb10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
