/*
 * Builds CPX wired, transmitter wired and wireless outputs, either with only an id set (plus the
 * device for wireless outputs) or as copies of existing outputs given through their interfaces.
 * Copies get their own Partitions dictionary, new lists, cloned SnapLSections elements and cloned
 * devices, so later edits to one object's collections do not change the other's.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;

namespace GaltaLio.Factories
{
    public static class OutputFactory
    {
        /// <summary>
        /// Only Id and an empty Name are set here; every other property keeps the type's defaults.
        /// </summary>
        public static CpxWiredOutput GetCpxWiredOutput(ushort id)
        {
            return new CpxWiredOutput
            {
                Id = id,
                Name = string.Empty
            };
        }

        /// <summary>
        /// Copies a CPX wired output, carrying its type, its duration and the fire, panic, help and
        /// silent-alarm emergency button flags.
        /// </summary>
        public static CpxWiredOutput GetCpxWiredOutput(ICpxOutput output)
        {
            return new CpxWiredOutput
            {
                Id = output.Id,
                Duration = output.Duration,
                Name = output.Name.StringClone(false),
                Partitions = new Dictionary<short, bool>(output.Partitions),
                Type = output.Type,
                SnapLSections = output.SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
                IsEmergencyButtonFire = output.IsEmergencyButtonFire,
                IsEmergencyButtonPanic = output.IsEmergencyButtonPanic,
                IsEmergencyButtonHelp = output.IsEmergencyButtonHelp,
                IsEmergencyButtonSilentAlarm = output.IsEmergencyButtonSilentAlarm
            };
        }

        public static TransmitterWiredOutput GetTransmitterWiredOutput(ushort id)
        {
            return new TransmitterWiredOutput
            {
                Id = id
            };
        }

        /// <summary>
        /// Copies a transmitter wired output with its reaction time and its watchdog and
        /// connection-loss triggers. Both lists are rebuilt as new lists that hold the same
        /// elements, so the phone number strings and the ActiveOutputByInputStates entries are not
        /// cloned here.
        /// </summary>
        public static TransmitterWiredOutput GetTransmitterWiredOutput(ITransmitterWiredOutput output)
        {
            return new TransmitterWiredOutput
            {
                Id = output.Id,
                Partitions = new Dictionary<short, bool>(output.Partitions),
                ReactionTime = output.ReactionTime,
                ActivateWhenEthernetWatchdog = output.ActivateWhenEthernetWatchdog,
                ActivateWhenMobileDataWatchdog = output.ActivateWhenMobileDataWatchdog,
                ActivateWhenMobileNetworkWatchdog = output.ActivateWhenMobileNetworkWatchdog,
                ActivateWhenWifiDataWatchdog = output.ActivateWhenWifiDataWatchdog,
                ActivateWhenNoConnectionToServer = output.ActivateWhenNoConnectionToServer,
                ActivateWhenNoGsmSignal = output.ActivateWhenNoGsmSignal,
                ActivateWhenNoWifiSignal = output.ActivateWhenNoWifiSignal,
                ActivatePhoneNumbers = new List<string>(output.ActivatePhoneNumbers),
                ActiveOutputByInputStates = new List<ActiveOutputByInputStates>(output.ActiveOutputByInputStates)
            };
        }

        /// <summary>
        /// Copies a CPX wireless output into a WirelessOutput, cloning the device and each
        /// SnapLSections element.
        /// </summary>
        public static WirelessOutput GetWirelessOutput(ICpxWirelessOutput output)
        {
            return new WirelessOutput
            {
                Id = output.Id,
                Duration = output.Duration,
                Name = output.Name.StringClone(false),
                Partitions = new Dictionary<short, bool>(output.Partitions),
                Type = output.Type,
                WirelessDevice = output.WirelessDevice.Clone() as WirelessDevice,
                SnapLSections = output.SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
                IsEmergencyButtonFire = output.IsEmergencyButtonFire,
                IsEmergencyButtonPanic = output.IsEmergencyButtonPanic,
                IsEmergencyButtonHelp = output.IsEmergencyButtonHelp
            };
        }

        /// <summary>
        /// Makes an output for a freshly added device, with Id set to the device Number cast to
        /// ushort. The device is stored as given, so it stays shared with the caller.
        /// </summary>
        public static WirelessOutput GetWirelessOutput(WirelessDevice wirelessDevice)
        {
            return new WirelessOutput
            {
                Id = (ushort)wirelessDevice.Number,
                Name = string.Empty,
                WirelessDevice = wirelessDevice
            };
        }
    }
}
