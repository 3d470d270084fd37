/*
 * Defines the PIR-CAM-30 motion detector as an 868-band device derived from MotionDetectorPircam
 * rather than MotionDetector. It has two editable settings on top of its fixed catalogue values.
 * GetXmlWirelessDevice passes the instance to XmlPircam30Device for its XmlWirelessDevice868 base.
 * ExtendedClone copies both settings from another PIR-CAM-30. The serial range 350000000 to
 * 359999999 starts one above PIR-30's maximum.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;
using System.Collections.Generic;

namespace GaltaLio.Domain.WirelessDevices.MotionDetectors.Models
{
    /// <summary>
    /// Pircam-30 dekektor ruchu
    /// </summary>
    [WirelessDevice]
    public class Pircam30MotionDetector : MotionDetectorPircam, IDetectorWithLED, IDetectorWithFrequentAlarms, IExtendedCloneable
    {
        /// <inheritdoc />
        public override string NameShortcut => "PIR-CAM-30";

        /// <inheritdoc />
        public override string Name => Resource.MotionDetectorWithCamera;

        /// <inheritdoc />
        public override uint SerialNumberMin => 350000000;

        /// <inheritdoc />
        public override uint SerialNumberMax => 359999999;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio868;

        /// <inheritdoc />
        public override string IconResourceName => "PIR_CAM_30";

        /// <inheritdoc />
        public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>() { DeviceType.CPX300W };

        /// <summary>
        /// Sygnalizacja alarmu za pomocą LED
        /// </summary>
        public bool SignalAlarmWithLED { get; set; }

        /// <summary>
        /// Bardzo częste alarmy
        /// </summary>
        public bool VeryFrequentAlarms { get; set; }

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Radio868 requires the 868 record base. A new record is built on each call.
            return new XmlPircam30Device(this);
        }

        /// <summary>
        /// Copies SignalAlarmWithLED and VeryFrequentAlarms from usingElement into this instance
        /// and returns usingElement, not this. For example, a source holding false and true leaves
        /// this instance with false and true.
        /// </summary>
        public object ExtendedClone(object usingElement)
        {
            // Any argument that is not a Pircam30MotionDetector, including a PIR-30, becomes null
            // here. The next line then throws NullReferenceException, before either flag is set.
            var element = usingElement as Pircam30MotionDetector;

            SignalAlarmWithLED = element.SignalAlarmWithLED;

            VeryFrequentAlarms = element.VeryFrequentAlarms;

            // Returning the source means callers must keep their own reference to this instance to
            // use the copied values.
            return element;
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Pircam30DeviceInfo and can be reassigned.
    /// </summary>
    public class XmlPircam30Device : XmlWirelessDevice868
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Pircam30DeviceInfo";

        public XmlPircam30Device()
        {
        }

        public XmlPircam30Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
