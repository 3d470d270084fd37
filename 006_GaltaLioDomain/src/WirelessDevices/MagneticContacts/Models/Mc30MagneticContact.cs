/*
 * Defines the MC-30 magnetic contact as an 868-band device with three editable settings on top of
 * its fixed catalogue values. GetXmlWirelessDevice passes the instance to XmlMc30Device for its
 * XmlWirelessDevice868 base. ExtendedClone copies the three settings from another MC-30 into this
 * one. The serial range 330000000 to 339999999 sits directly below PIR-30's range.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.MagneticContacts.Models
{
    /// <summary>
    /// MC-30 Czujnik otwarcia drzwi/okna
    /// </summary>
    [WirelessDevice]
    public class Mc30MagneticContact : MagneticContact, IDetectorWithLED, IDetectorWithFrequentAlarms, IDetectorWithExternalWired, IExtendedCloneable
    {
        /// <inheritdoc />
        public override string NameShortcut => "MC-30";

        /// <inheritdoc />
        public override string Name => Resource.MagneticContact;

        /// <inheritdoc />
        public override uint SerialNumberMin => 330000000;

        /// <inheritdoc />
        public override uint SerialNumberMax => 339999999;

        /// <inheritdoc />
        public override RadioType RadioType => RadioType.Radio868;

        /// <inheritdoc />
        public override string IconResourceName => "MC_30";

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

        /// <summary>
        /// Liczba reakcji czujników przewodowych dla czujnika MC-30
        /// </summary>
        public int ExternalWiredDetector { get; set; } = -1;

        /// <inheritdoc />
        public override XmlWirelessDeviceBase GetXmlWirelessDevice()
        {
            // Radio868 requires the 868 record base, unlike the 433 contacts MC-10 and MC-11.
            return new XmlMc30Device(this);
        }

        /// <summary>
        /// Copies SignalAlarmWithLED, VeryFrequentAlarms and ExternalWiredDetector from
        /// usingElement into this instance, and leaves usingElement unchanged. For example, if the
        /// source holds true, false and 3, this instance ends with the same three values. It
        /// returns usingElement, not this.
        /// </summary>
        public object ExtendedClone(object usingElement)
        {
            // The "as" cast yields null for any argument that is not an Mc30MagneticContact. The
            // first property read then throws NullReferenceException, before any setting is
            // changed.
            var element = usingElement as Mc30MagneticContact;

            SignalAlarmWithLED = element.SignalAlarmWithLED;

            VeryFrequentAlarms = element.VeryFrequentAlarms;

            // ExternalWiredDetector starts at -1 on a new instance, so copying it also copies -1
            // when the source was never assigned.
            ExternalWiredDetector = element.ExternalWiredDetector;

            // The source object is returned, so callers that want the updated copy must keep their
            // own reference to this instance.
            return element;
        }
    }

    /// <summary>
    /// XmlName defaults per instance to Mc30DeviceInfo and can be reassigned.
    /// </summary>
    public class XmlMc30Device : XmlWirelessDevice868
    {
        /// <inheritdoc />
        public override string XmlName { get; set; } = "Mc30DeviceInfo";

        public XmlMc30Device()
        {
        }

        public XmlMc30Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
        {
        }
    }
}
