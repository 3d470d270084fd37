/*
 * Describes the RC-10 model, a four-button 433 MHz remote. It keeps one default button layout for
 * CPX300W panels and a general one for every other panel type. It creates an XmlRc10Device written
 * as Rc10DeviceInfo.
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
    public class Rc10RemoteController:RemoteController
    {
        #region[public property]

        public override string NameShortcut => "RC-10";
        public override string Name => Resource.RemoteControllerWithFoursButtons;
        /// <summary>
        /// The range 0x3100000 to 0x31FFFFF holds 1,048,576 serial numbers.
        /// </summary>
        public override uint SerialNumberMin => 0x3100000;
        public override uint SerialNumberMax => 0x31FFFFF;
        public override RadioType RadioType => RadioType.Radio433;

        public override string IconResourceName => "RC_10";
        /// <summary>
        /// The five panel types are rebuilt into a new list on each read.
        /// </summary>
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>
        {
            DeviceType.CPX200NW,
            DeviceType.CPX200NWB,
            DeviceType.CPX220NWB,
            DeviceType.CPX230NWB,
            DeviceType.CPX300W
        };
        public override Dictionary<DeviceType, UniversalValue[]> ButtonsDefaultFunctions
        {
            get
            {
                // The two layouts differ only in the first button. A lookup for CPX300W returns
                // ArmInFullMode, Disarm, SilentAlarm, Alarm. A lookup for CPX220NWB finds no key
                // of its own, falls back to None, and returns Arm, Disarm, SilentAlarm, Alarm.
                var result = new Dictionary<DeviceType, UniversalValue[]>();
                result[DeviceType.None] = new[] { ButtonFunction.Arm, ButtonFunction.Disarm, ButtonFunction.SilentAlarm, ButtonFunction.Alarm };
                result[DeviceType.CPX300W]=new[] { ButtonFunction.ArmInFullMode, ButtonFunction.Disarm, ButtonFunction.SilentAlarm, ButtonFunction.Alarm };
                return result;
            }
        }
        #endregion

        public override XmlWirelessDeviceBase GetXmlWirelessDevice()=>new XmlRc10Device(this);
    }
    public class XmlRc10Device : XmlWirelessDevice433
    {
        #region[public property]

        public override string XmlName { get; set; } = "Rc10DeviceInfo";

        #endregion
        /// <summary>
        /// XmlSerializer uses this parameterless constructor to instantiate the class.
        /// </summary>
        public XmlRc10Device()
        {
        }
        public XmlRc10Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
