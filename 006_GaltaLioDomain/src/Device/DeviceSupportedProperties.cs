/*
 * Holds one boolean per optional device feature, plus the lock types a model offers. Every
 * settable flag starts false, so each model's initializer lists only what it supports. A few
 * read-only properties combine stored flags into broader checks.
 */
using GaltaLio.Tcl;

namespace GaltaLio.Domain.Device
{
    public class DeviceSupportedProperties
    {
        // SMART devices stuff: snap key etc...
        public bool SmartDevices { get; set; }
        public bool SmartHomeConfiguration { get; set; }
        public bool AvaKey { get; set; }
        public bool PirCam { get; set; }
        public bool WirelessSirenWithoutZones { get; set; }
        public bool WirelessSirenWithZones { get; set; }
        /// <summary>
        /// True when either wireless siren variant is set, with or without zones.
        /// </summary>
        public bool WirelessSiren => WirelessSirenWithZones || WirelessSirenWithoutZones;
        /// <summary>
        /// True if any of the six wireless-related flags is set; DevicesWithZonesSeparate builds on
        /// this.
        /// </summary>
        public bool AnyWirelessDevices => AvaKey || WirelessSirenWithoutZones || WirelessSirenWithZones
                                          || WirelessDevice || WirelessKeypad || RemoteController;

        public bool DevicesWithZones { get; set; }
        /// <summary>
        /// True for any wireless device as above, or when DevicesWithZones is set directly.
        /// </summary>
        public bool DevicesWithZonesSeparate => AnyWirelessDevices || DevicesWithZones;

        public bool DualSim { get; set; }
        public bool PhotoServer { get; set; }
        public bool ChannelPriorities { get; set; }
        public bool RemoteController { get; set; }
        public bool WirelessDevice { get; set; }
        public bool WirelessKeypad { get; set; }
        public bool TEOL { get; set; }
        public bool SnapL { get; set; }
        public bool ExtensionModules { get; set; }
        public bool Chime { get; set; }
        public bool AlarmUsingLED { get; set; }
        public bool EmergencyButtons { get; set; }
        public bool NewWirelessKeypad { get; set; }
        public bool NewWiredOutputPhoneNumbers { get; set; }
        public bool KP32 { get; set; }

        /// <summary>
        /// Empty by default rather than null, so callers can enumerate it for models that declare
        /// no locks.
        /// </summary>
        public LockType[] Locks { get; set; } = new LockType[] { };

        // Local & Remote settings

        // control panel
        public bool UserCode { get; set; }
        public bool ExtendedEthernetValues { get; set; }
        public bool PSTN { get; set; }
        public bool MonitorCode { get; set; }
        public bool FirmwareCode { get; set; }
        public bool UserCategory { get; set; }
        public bool UserName { get; set; }
        public bool UserNameInMemoryMap { get; set; }
        public bool UserSnapCRC { get; set; }
        public bool UserOldSnapCommands { get; set; }
        public bool UserNewSnapCommands { get; set; }
        /// <summary>
        /// A model counts as supporting users when either the old or the new snap command set is
        /// flagged.
        /// </summary>
        public bool Users => UserOldSnapCommands || UserNewSnapCommands;
        public bool DNS { get; set; }
        public bool ContactId { get; set; }
        public bool WiredKeypad { get; set; }
        public bool AlarmHistoryNotificationDisabling { get; set; }
        public bool QuickArming { get; set; }
        public bool PreventArming { get; set; }
        public bool PartitionArmingModeInsteadInputsInterlockingStates { get; set; }
        public bool AccessCodeLength { get; set; }
        public bool ControlPanelSettingsKeypadAndRemotesBothSupported { get; set; }
        public bool ControlPanelMultiStatusZoneStatusPacked { get; set; }
        public bool AlarmMemory { get; set; }
        public bool SmsMessageAutoNumber { get; set; }
        public bool NamedLines { get; set; }

        public bool PartitionSoundSignalling { get; set; }

        public bool PartitionAutoArming { get; set; }

        public bool A1D8UserIds { get; set; }
        public bool A1D8LineNumbers { get; set; }

        public bool OnlyWifiChannel { get; set; }
        public bool Ethernet { get; set; }
        public bool Wifi { get; set; }
        public bool CellularNetwork { get; set; }
        public bool SmsMode { get; set; }
        public bool UsingUsedPartitionsInMultiStatus { get; set; }
        public bool UsingUsedOutputsInMultiStatus { get; set; }
        public bool ZoneStatusUseIndexAsZoneNumber { get; set; }
        public bool NotUsingAllEventsForTimeUpdate { get; set; }
        public bool SmsModeAfterFailedConnectionAttempts { get; set; }
        public bool ExternalPhoneLine { get; set; }
        public bool PhoneLineNonVolatileEvents { get; set; }

        // battery
        public bool Battery { get; set; }
        /// <summary>
        /// AC and DC are independent flags; some models, such as Lx2nb, set both.
        /// </summary>
        public bool AC { get; set; }
        public bool DC { get; set; }
        public bool ReportDcPowerFailureLongerThan { get; set; }
        public bool EmiJsonConfiguration { get; set; }
        public bool SleepWhenBatteryVoltageLessThan { get; set; }
        public bool SleepWhenLowDcVoltage { get; set; }

        public bool Grade3 { get; set; }
        public bool DualPath { get; set; }
        public bool NonVolatileEvents { get; set; }
        public bool SmartConnect { get; set; }
        /// <summary>
        /// When set, TransmitterDevice names the input numbered WiredInputs "TMP" and shifts later
        /// input labels down by one. It also lowers the output threshold for the OUT label from 2
        /// to 1.
        /// </summary>
        public bool TamperInput { get; set; }
        public bool NoGsm { get; set; }
        public bool NoSiaProtocol { get; set; }
        public bool UseDuressCode { get; set; }
        public bool SiaIpDc09 { get; set; }
        /// <summary>
        /// Together with Counts.BidirectionalInputsOutputs, decides which inputs and outputs
        /// TransmitterDevice names with the line templates and I/O labels.
        /// </summary>
        public bool BidirectionalIO { get; set; }
        
        /// <summary>
        /// The internal setter means only code in this assembly, such as the model initializers,
        /// can assign it.
        /// </summary>
        public bool AdvancedInstaller { get; internal set; }
        public bool OutputStatusFromStatusEvent { get; set; }
        public bool ConnectionChannelProfiles { get; set; }
        public bool ExternalControlPanelPowerSupplyVoltage { get; set; }

        /// <summary>
        /// Settings saved only by Wired connection and no possible via Wireless connection
        /// </summary>
        public bool SettingsSavedByWiredConnectionOnly { get; set; }
    }
}
