/*
 * Adds wireless settings to an input and provides value equality and deep cloning over both the
 * base fields and these. Clone copies each field by hand. A field added to Input or WirelessInput
 * must also be added there, or clones will not carry it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Inputs
{
    public class WirelessInput : Input, IWirelessInput
    {
        public WirelessDevice WirelessDevice { get; set; }
        public bool SignalAlarmWithLED { get; set; }
        public bool VeryFrequentAlarms { get; set; }
        public int ExternalWiredDetector { get; set; }

        /// <summary>
        /// Any object that is not a WirelessInput, including null, compares unequal. Otherwise the
        /// device, the three wireless settings and the base fields must all match.
        /// </summary>
        public override bool Equals(object obj)
        {
            var wirelessInput = obj as WirelessInput;
            if (wirelessInput == null) return false;

            return WirelessDevice.Equals(wirelessInput.WirelessDevice)
                   && SignalAlarmWithLED == wirelessInput.SignalAlarmWithLED
                   && VeryFrequentAlarms == wirelessInput.VeryFrequentAlarms
                   && ExternalWiredDetector == wirelessInput.ExternalWiredDetector
                   && base.Equals(obj);
        }

        /// <summary>
        /// Hashes only the base fields; the wireless fields compared in Equals do not change the
        /// hash.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public override object Clone()
        {
            // The device and each SnapLSections item are cloned, and Partitions gets a new
            // dictionary, so editing the copy leaves this input untouched. A null Partitions stays
            // null.
            var wirelessInputClone = new WirelessInput
            {
                // from input
                Delay = Delay,
                Id = Id,
                InterlockingDisruptions = InterlockingDisruptions,
                IsAlarmAfterTimeForExit = IsAlarmAfterTimeForExit,
                IsChime = IsChime,
                IsIgnoreDuringArming = IsIgnoreDuringArming,
                IsInterlocking = IsInterlocking,
                IsInterlockingAfterTimeForExit = IsInterlockingAfterTimeForExit,
                IsInterlockingPermanent = IsInterlockingPermanent,
                Mode = Mode,
                Name = Name.StringClone(),
                ResponseType = ResponseType,
                Sensitivity = Sensitivity,
                WirelessDevice = WirelessDevice.Clone() as WirelessDevice,
                Partitions = Partitions == null ? null : new Dictionary<short, bool>(Partitions),
                // from WirelessInput
                SignalAlarmWithLED = SignalAlarmWithLED,
                SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
                VeryFrequentAlarms = VeryFrequentAlarms,
                ExternalWiredDetector = ExternalWiredDetector
            };
            return wirelessInputClone;
        }
    }
}
