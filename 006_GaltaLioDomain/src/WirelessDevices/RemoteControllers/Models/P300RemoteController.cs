/*
 * Describes the P300 model, a 433 MHz remote with two buttons. It has no listed panel types, and
 * its default button functions are stored under DeviceType.None only. It creates an XmlP300Device,
 * written as P300DeviceInfo.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.WirelessDevices.RemoteControllers.Models
{
    [WirelessDeviceAttribute]
    public class P300RemoteController : RemoteController
    {
        #region[public property]

        public override string NameShortcut => "P300";
        public override string Name => Resource.RemoteControllerWithTwoButtons;
        /// <summary>
        /// The hex range 0x3000000 to 0x30FFFFF spans 1,048,576 serials.
        /// </summary>
        public override uint SerialNumberMin => 0x3000000;
        public override uint SerialNumberMax => 0x30FFFFF;

        public override RadioType RadioType => RadioType.Radio433;

        /// <summary>
        /// The list is empty, so no panel type is listed for this model.
        /// </summary>
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>();
        public override Dictionary<DeviceType, UniversalValue[]> ButtonsDefaultFunctions
        {
            get
            {
                // A new dictionary is built on each read. Because only the None key is filled,
                // GetButtonsDefaultFunctions falls back to it for every panel type and returns
                // Arm, then Disarm.
                var result = new Dictionary<DeviceType, UniversalValue[]>();
                result[DeviceType.None] = new[] { ButtonFunction.Arm, ButtonFunction.Disarm };
                return result;
            }
        }
        #endregion

        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlP300Device(this);
    }
    public class XmlP300Device : XmlWirelessDevice433
    {
        #region[public property]

        public override string XmlName { get; set; } = "P300DeviceInfo";

        #endregion

        /// <summary>
        /// XmlSerializer requires this public parameterless constructor to build the object during
        /// reading.
        /// </summary>
        public XmlP300Device()
        {
        }
        public XmlP300Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
