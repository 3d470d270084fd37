/*
 * Describes the RC-30 model, a five-button 868 MHz remote for CPX300W panels that also holds an
 * array of extra button functions. Cloning carries that array over through ExtendedClone. The XML
 * form, XmlRc30Device, is written as Rc30DeviceInfo and has its own ExtraButtonsFunctions element.
 */
using GaltaLio.Domain.Device;
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.WirelessDevices.RemoteControllers.Models
{
    [WirelessDeviceAttribute]
    public class Rc30RemoteController : RemoteController, IRemoteWithExtraButtons, IExtendedCloneable
    {
        #region[public property]

        public override string NameShortcut => "RC-30";
        public override string Name => Resource.RemoteControllerWithFiveButtons;
        /// <summary>
        /// The decimal range 820000000 to 829999999 spans 10,000,000 serial numbers.
        /// </summary>
        public override uint SerialNumberMin => 820000000;
        public override uint SerialNumberMax => 829999999;
        public override RadioType RadioType => RadioType.Radio868;
        public override string IconResourceName => "RC_30";
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType> { 
            DeviceType.CPX300W
        };
        public override Dictionary<DeviceType, UniversalValue[]> ButtonsDefaultFunctions
        {
            get
            {
                var result = new Dictionary<DeviceType, UniversalValue[]>();
                result[DeviceType.None] = new[] { ButtonFunction.ArmInFullMode, ButtonFunction.Disarm, ButtonFunction.ArmInSleepMode, ButtonFunction.ArmInStayMode, ButtonFunction.Alarm };
                return result;
            }
        }

        /// <summary>
        /// Replaces the four RC-10 images of RemoteController with five images, one for each
        /// default function listed above.
        /// </summary>
        public override IList<string> ButtonsImageNames => new List<string>{ "RC_30_Button1", "RC_30_Button2", "RC_30_Button3", "RC_30_Button4", "RC_30_Button5" };

        #endregion

        public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlRc30Device(this);
        /// <summary>
        /// WirelessDevice.Clone calls this on the new copy with the original as the argument, which
        /// copies the original's ExtraButtonsFunctions into the copy. Only the array reference is
        /// assigned, so the copy and the original share one array. The argument must be an
        /// Rc30RemoteController, or src is null and the read throws. The returned argument is not
        /// used by Clone.
        /// </summary>
        public object ExtendedClone(object usingElement)
        {
            Rc30RemoteController src = usingElement as Rc30RemoteController;
            ExtraButtonsFunctions = src.ExtraButtonsFunctions;
            return src;
        }

            /// <summary>
            /// Starts as an empty array rather than null.
            /// </summary>
            public UniversalValue[] ExtraButtonsFunctions { get; set; } = new UniversalValue[0];
    }
    public class XmlRc30Device : XmlWirelessDevice868
    {
        #region[public property]

        public override string XmlName { get; set; } = "Rc30DeviceInfo";

        /// <summary>
        /// Written as repeated ExtraButtonsFunctions elements. The initializer supplies one entry
        /// with Value 0 until something else assigns the property.
        /// </summary>
        [XmlElement("ExtraButtonsFunctions")]
        public UniversalValue[] ExtraButtonsFunctions { get; set; } = { new UniversalValue { Value = 0 } };

        #endregion
        public XmlRc30Device()
        {
        }
        public XmlRc30Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
