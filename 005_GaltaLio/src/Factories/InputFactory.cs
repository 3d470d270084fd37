/*
 * Builds input objects for the two wired kinds, for wireless detectors and for wireless keypads.
 * Each is made either from an id or device with fixed starting settings, or as a copy of an
 * existing input given through its interface. The copying overloads give the new object its own
 * Partitions dictionary, cloned SnapLSections elements and, for wireless inputs, a cloned device,
 * so editing the copy leaves the source's collections and device untouched. The methods share no
 * state, and each call returns a new object.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;

namespace GaltaLio.Factories
{
    public static class InputFactory
    {
        /// <summary>
        /// Starting settings for a wired CPX input are normally open, instant response, no
        /// interlocking, sensitivity 250 and no partitions, because the Partitions dictionary
        /// starts empty. Delay is the CpxInputDelay default converted by TenMilisecondsToSeconds
        /// and then cast to uint.
        /// </summary>
        public static CpxWiredInput GetCpxWiredInput(short id)
        {
            return new CpxWiredInput
            {
                Id = id,
                Name = string.Empty,
                Mode = InputMode.NO,
                ResponseType = InputResponseType.Instant,
                IsInterlocking = false,
                InterlockingDisruptions = 0,
                IsInterlockingPermanent = false,
                IsInterlockingAfterTimeForExit = false,
                Sensitivity = 250,
                Delay = (uint)CpxInputDelay.Default.TenMilisecondsToSeconds(),
                IsAlarmAfterTimeForExit = false,
                IsIgnoreDuringArming = false,
                IsChime = false,
                Partitions = new Dictionary<short, bool>()
            };
        }

        /// <summary>
        /// Copies any ICpxInput into a concrete CpxWiredInput. Partitions is a new dictionary, and
        /// since its keys and values are short and bool, a change to either dictionary never shows
        /// in the other. Each SnapLSections element is cloned into a new list.
        /// </summary>
        public static CpxWiredInput GetCpxWiredInput(ICpxInput input)
        {
            return new CpxWiredInput
            {
                Delay = input.Delay,
                Id = input.Id,
                InterlockingDisruptions = input.InterlockingDisruptions,
                IsAlarmAfterTimeForExit = input.IsAlarmAfterTimeForExit,
                IsChime = input.IsChime,
                IsIgnoreDuringArming = input.IsIgnoreDuringArming,
                IsInterlocking = input.IsInterlocking,
                IsInterlockingAfterTimeForExit = input.IsInterlockingAfterTimeForExit,
                IsInterlockingPermanent = input.IsInterlockingPermanent,
                Mode = input.Mode,
                Name = input.Name.StringClone(false),
                ResponseType = input.ResponseType,
                Sensitivity = input.Sensitivity,
                Partitions = new Dictionary<short, bool>(input.Partitions),
                SnapLSections = input.SnapLSections.Select(e => e.Clone() as SectionValue).ToList()
            };
        }

        /// <summary>
        /// Starting settings for an input on the transmitter's wired side. Only Id, an empty Name,
        /// normally open mode, sensitivity 40 and an empty Partitions dictionary are set here.
        /// ResponseType and the locking and interlocking fields keep the type's defaults.
        /// </summary>
        public static TransmitterWiredInput GetTransmitterWiredInput(short id)
        {
            return new TransmitterWiredInput
            {
                Id = id,
                Name = string.Empty,
                Mode = InputMode.NO,
                Sensitivity = 40,
                Partitions = new Dictionary<short, bool>()
            };
        }

        /// <summary>
        /// Copies a transmitter wired input, carrying over its lock flag and its interlocking
        /// duration and violation count, with a separate Partitions dictionary. Unlike the CPX
        /// copy, it copies no SnapLSections.
        /// </summary>
        public static TransmitterWiredInput GetTransmitterWiredInput(ITransmitterWiredInput input)
        {
            return new TransmitterWiredInput
            {
                Id = input.Id,
                Mode = input.Mode,
                Name = input.Name.StringClone(false),
                Sensitivity = input.Sensitivity,
                ResponseType = input.ResponseType,
                IsLocked = input.IsLocked,
                InterlockingDuration = input.InterlockingDuration,
                IsInterlocking = input.IsInterlocking,
                InterlockingViolations = input.InterlockingViolations,
                Partitions = new Dictionary<short, bool>(input.Partitions)
            };
        }

        /// <summary>
        /// Wraps a freshly added wireless device as an input whose Id is the device Number cast to
        /// short. Mode is alarm plus normally closed, and sensitivity is 0; the other settings
        /// match a new CPX wired input. The device object is stored as given rather than cloned, so
        /// the input and the caller share it.
        /// </summary>
        public static WirelessInput GetWirelessInput(WirelessDevice wirelessDevice)
        {
            // These are the fallbacks for a device that lacks the matching capability: the LED and
            // frequent-alarm options off, and -1 for the external wired detector. Each value is
            // replaced below only when the device implements the corresponding interface, so a
            // device implementing all three interfaces supplies all three values.
            var signalAlarmWithLED = false;
            var veryFrequentAlarms = false;
            var externalWiredDetector = -1;

            if (wirelessDevice is IDetectorWithLED detectorWithLED)
            {
                signalAlarmWithLED = detectorWithLED.SignalAlarmWithLED;
            }

            if (wirelessDevice is IDetectorWithFrequentAlarms detectorWithFrequentAlarms)
            {
                veryFrequentAlarms = detectorWithFrequentAlarms.VeryFrequentAlarms;
            }

            if (wirelessDevice is IDetectorWithExternalWired detectorWithExternalWired)
            {
                externalWiredDetector = detectorWithExternalWired.ExternalWiredDetector;
            }

            return new WirelessInput
            {
                WirelessDevice = wirelessDevice,
                Id = (short)wirelessDevice.Number,
                Name = string.Empty,
                Mode = InputMode.HasAlarm | InputMode.NC,
                ResponseType = InputResponseType.Instant,
                IsInterlocking = false,
                InterlockingDisruptions = 0,
                IsInterlockingPermanent = false,
                IsInterlockingAfterTimeForExit = false,
                Sensitivity = 0,
                Delay = (uint)CpxInputDelay.Default.TenMilisecondsToSeconds(),
                IsAlarmAfterTimeForExit = false,
                IsIgnoreDuringArming = false,
                IsChime = false,
                SignalAlarmWithLED = signalAlarmWithLED,
                VeryFrequentAlarms = veryFrequentAlarms,
                ExternalWiredDetector = externalWiredDetector,
                Partitions = new Dictionary<short, bool>()
            };
        }

        /// <summary>
        /// Builds a keypad from a device the same way as a new wireless input, except that Delay is
        /// 0. The LED, frequent-alarm and external-detector values are fixed at false, false and -1
        /// without checking what the device supports.
        /// </summary>
        public static WirelessKeypad GetWirelessKeypad(WirelessDevice wirelessDevice)
        {
            return new WirelessKeypad
            {
                WirelessDevice = wirelessDevice,
                Id = (short)wirelessDevice.Number,
                Name = string.Empty,
                Mode = InputMode.HasAlarm | InputMode.NC,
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
                Partitions = new Dictionary<short, bool>(),
                SignalAlarmWithLED = false,
                VeryFrequentAlarms = false,
                ExternalWiredDetector = -1
            };
        }

        /// <summary>
        /// Turns an existing wireless input into a keypad. Only the device (cloned), the name, the
        /// partitions and the SnapLSections carry over; mode, response, delay, interlocking and
        /// capability values are reset to keypad starting settings. Id is taken from the device
        /// Number, not from input.Id.
        /// </summary>
        public static WirelessKeypad GetWirelessKeypad(IWirelessInput input)
        {
            return new WirelessKeypad
            {
                WirelessDevice = input.WirelessDevice.Clone() as WirelessDevice,
                Id = (short)input.WirelessDevice.Number,
                Name = input.Name.StringClone(false),
                Mode = InputMode.HasAlarm | InputMode.NC,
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
                Partitions = new Dictionary<short, bool>(input.Partitions),
                SignalAlarmWithLED = false,
                ExternalWiredDetector = -1,
                SnapLSections = input.SnapLSections.Select(e => e.Clone() as SectionValue).ToList()
            };
        }

        /// <summary>
        /// Makes a full copy of a wireless input, keeping its own Id and capability values. The
        /// device and each SnapLSections element are cloned, and the copy gets a separate
        /// Partitions dictionary.
        /// </summary>
        public static WirelessInput GetWirelessInput(IWirelessInput input)
        {
            return new WirelessInput
            {
                Delay = input.Delay,
                Id = input.Id,
                InterlockingDisruptions = input.InterlockingDisruptions,
                IsAlarmAfterTimeForExit = input.IsAlarmAfterTimeForExit,
                IsChime = input.IsChime,
                IsIgnoreDuringArming = input.IsIgnoreDuringArming,
                IsInterlocking = input.IsInterlocking,
                IsInterlockingAfterTimeForExit = input.IsInterlockingAfterTimeForExit,
                IsInterlockingPermanent = input.IsInterlockingPermanent,
                Mode = input.Mode,
                Name = input.Name.StringClone(false),
                ResponseType = input.ResponseType,
                Sensitivity = input.Sensitivity,
                WirelessDevice = input.WirelessDevice.Clone() as WirelessDevice,
                Partitions = new Dictionary<short, bool>(input.Partitions),
                SignalAlarmWithLED = input.SignalAlarmWithLED,
                VeryFrequentAlarms = input.VeryFrequentAlarms,
                ExternalWiredDetector = input.ExternalWiredDetector,
                SnapLSections = input.SnapLSections.Select(e => e.Clone() as SectionValue).ToList()
            };
        }
    }
}
