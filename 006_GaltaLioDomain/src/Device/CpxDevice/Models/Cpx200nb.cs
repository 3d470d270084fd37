/*
 * Describes a supported CPX control panel variant that recognises family 6 hardware with a
 * platform-C based module and no ISM module, and lists CPX200N as a type it can import from.
 * Besides counts and support flags, its properties name a blank file, a logo and the remote
 * control button functions it offers.
 */
using System.Collections.Generic;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx200nb : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX200NB;

        public Cpx200nb()
        {
            Supported = true;

            // Only wired, partition, user, keypad and SMS counts are given. Counts left out, such
            // as WirelessInputs and WirelessOutputs, keep whatever value DeviceCounts gives them.
            Counts = new DeviceCounts
            {
                WiredInputs = 7,
                WiredOutputs = 3,
                Partitions = 2,
                Users = 9,
                SmsForwards = 2,
                AuthorizedSmsPhoneNumbers = 5,
                SmsCustomMessageLength = 31,
                SmsNotifications = 10,
                SmsMessagesTotal = 32,
                WiredKeypads = 3,
            };
            // The button functions switch outputs 1 to 3 on and off, matching WiredOutputs = 3,
            // and arm in full, sleep or stay mode. Compared with Cpx200n, the support set adds
            // DevicesWithZones, packed multi-status zone status, UserSnapCRC, zone index as zone
            // number, AC and SMS mode after failed connection attempts.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                BlankFileName = "blank_cpx200nb",
                EventsFileName = "Events_CPX",
                LogoImageName = "CallistoW",
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw =>
                        hw.Family == 6 &&
                        hw.HasISM == false &&
                        hw.HasPlatformCBasedModule == true
                    ,
                    RecvBufferSize = 256,
                },
                CanImportFrom = new[] { DeviceType.CPX200N },
                RemoteControlButtonFunctionsAvailable = new List<UniversalValue>
                {
                    ButtonFunction.Nop,
                    ButtonFunction.ArmInFullMode,
                    ButtonFunction.ArmInSleepMode,
                    ButtonFunction.ArmInStayMode,
                    ButtonFunction.Disarm,
                    ButtonFunction.Alarm,
                    ButtonFunction.SilentAlarm,
                    ButtonFunction.Medic,
                    ButtonFunction.Out1On,
                    ButtonFunction.Out2On,
                    ButtonFunction.Out3On,
                    ButtonFunction.Out1Off,
                    ButtonFunction.Out2Off,
                    ButtonFunction.Out3Off,
                },
                Support = new DeviceSupportedProperties
                {
                    DevicesWithZones = true,
                    UserOldSnapCommands = true,
                    SmsMode = true,
                    CellularNetwork = true,
                    WiredKeypad = true,
                    EmergencyButtons = true,
                    PartitionArmingModeInsteadInputsInterlockingStates = true,
                    ControlPanelMultiStatusZoneStatusPacked = true,
                    Battery = true,
                    PartitionSoundSignalling = true,
                    PartitionAutoArming = true,
                    UserSnapCRC = true,
                    ZoneStatusUseIndexAsZoneNumber = true,
                    AC = true,
                    UseDuressCode = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                },
                UserRecordSizeInNVTable = 20,
            };
        }

        /// <summary>
        /// Returns the enum name of Type, so an instance prints as CPX200NB.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
