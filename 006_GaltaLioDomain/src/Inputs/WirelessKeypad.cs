/*
 * Treats a wireless keypad as an input whose settings are fixed. Whether it supports multiple
 * partitions depends on the concrete device model.
 */
using System.Collections.Generic;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.Keypads.Models;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Inputs
{
    public class WirelessKeypad : WirelessInput, IWirelessKeypad
    {
        /// <summary>
        /// True only when the attached device is a Kp4wKeypad.
        /// </summary>
        public bool SupportMultiPartitions => WirelessDevice is Kp4wKeypad;

        public override object Clone()
        {
            // Only the device, the name and Partitions are carried over. Id comes from the device
            // number, and every other input setting is reset to a fixed value. SnapLSections,
            // VeryFrequentAlarms and ExternalWiredDetector are not assigned.
            var wirelessKeypadClone = new WirelessKeypad
            {
                WirelessDevice = WirelessDevice.Clone() as WirelessDevice,
                Id = (short) WirelessDevice.Number,
                Name = Name.StringClone(),
                Mode = InputMode.Wireless,
                ResponseType = InputResponseType.Instant,
                IsInterlocking = false,
                InterlockingDisruptions = 0,
                IsInterlockingPermanent = false,
                IsInterlockingAfterTimeForExit = false,
                Sensitivity = 0,
                Delay = 0,
                IsAlarmAfterTimeForExit = false,
                IsIgnoreDuringArming = false,
                IsChime = false,
                Partitions = Partitions == null ? null : new Dictionary<short, bool>(Partitions),
                SignalAlarmWithLED = false
            };
            return wirelessKeypadClone;
        }
    }
}
