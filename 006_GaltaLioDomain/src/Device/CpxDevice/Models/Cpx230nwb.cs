/*
 * Describes a supported CPX control panel variant with 25 wireless inputs, 3 wireless outputs, 32
 * remotes, users and wireless keypads, larger memory and receive buffer sizes, and a wider support
 * set including TEOL, chime, Contact ID and three lock types. It recognises family 6 hardware with
 * ISM and platform-C modules reporting 2 partitions, 3 outputs and 14 inputs, whatever its model.
 * It lists the four CPX200 types and CPX220NWB as import sources.
 */
using System.Collections.Generic;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx230nwb : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX230NWB;

        public Cpx230nwb()
        {
            Supported = true;

            // Wired outputs take numbers 1 to 3 and the 3 wireless outputs follow them.
            // WirelessOutputIdToNumber(0) gives 0 + 3 + 1 = 4, id 2 gives 6, and id 3 gives 0. In
            // the other direction, WirelessOutputNumberToId(6) gives 2, while 3 and 7 both give 0
            // because they fall outside 4 to 6.
            Counts = new DeviceCounts
            {
                WirelessInputs = 25,
                WiredInputs = 7,
                WiredOutputs = 3,
                Partitions = 2,
                RemoteControllers = 32,
                WirelessOutputs = 3,
                Users = 32,
                WirelessKeypads = 32,
                SmsForwards = 2,
                AuthorizedSmsPhoneNumbers = 5,
                SmsCustomMessageLength = 31,
                SmsNotifications = 10,
                SmsMessagesTotal = 32,
                WiredKeypads = 3,
            };
            // MemorySize works out to 7680 * 2 + 512 = 15872, against 7680 in the CPX200 variants,
            // and RecvBufferSize to 256 + 89 = 345. With no Model check, any family 6 board with
            // both modules and the 2/3/14 layout matches here; Cpx200nwb and Cpx220nwb exclude
            // exactly that layout. The remote buttons offer plain Arm and ArmImmediately instead
            // of the full, sleep and stay modes of Cpx200nb.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                BlankFileName = "blank_cpx230nwb",
                EventsFileName = "Events_CPX",
                LogoImageName = "Callisto32",
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680 * 2 + 512,

                    Matches = hw =>
                        hw.Family == 6 &&
                        hw.HasISM == true &&
                        hw.HasPlatformCBasedModule == true &&
                        hw.Partitions == 2 &&
                        hw.Outputs == 3 &&
                        hw.Inputs == 14
                    ,
                    RecvBufferSize = 256 + 89,
                },
                CanImportFrom = new[]
                {
                    DeviceType.CPX200N,
                    DeviceType.CPX200NB,
                    DeviceType.CPX200NW,
                    DeviceType.CPX200NWB,
                    DeviceType.CPX220NWB
                },
                RemoteControlButtonFunctionsAvailable = new List<UniversalValue>
                {
                    ButtonFunction.Nop,
                    ButtonFunction.Arm,
                    ButtonFunction.Disarm,
                    ButtonFunction.Alarm,
                    ButtonFunction.SilentAlarm,
                    ButtonFunction.Out1On,
                    ButtonFunction.Out2On,
                    ButtonFunction.Out3On,
                    ButtonFunction.Out1Off,
                    ButtonFunction.Out2Off,
                    ButtonFunction.Out3Off,
                    ButtonFunction.ArmImmediately,
                    ButtonFunction.Medic
                },
                UserRecordSizeInNVTable = 20,
                Support = new DeviceSupportedProperties
                {
                    SmsMode = true,
                    CellularNetwork = true,
                    WirelessDevice = true,
                    WirelessKeypad = true,
                    RemoteController = true,
                    WirelessSirenWithoutZones = true,
                    TEOL = true,
                    Chime = true,
                    EmergencyButtons = true,
                    KP32 = true,
                    UserNewSnapCommands = true,
                    UserCategory = true,
                    ContactId = true,
                    Locks = new[]
                    {
                        LockType.Premises,
                        LockType.DefaultsRestoral,
                        LockType.CommunicationParameters,
                    },
                    WiredKeypad = true,
                    AlarmHistoryNotificationDisabling = true,
                    QuickArming = true,
                    PreventArming = true,
                    AccessCodeLength = true,
                    AlarmMemory = true,
                    NamedLines = true,
                    PartitionSoundSignalling = true,
                    PartitionAutoArming = true,
                    A1D8UserIds = true,
                    A1D8LineNumbers = true,
                    Battery = true,
                    UserNameInMemoryMap = true,
                    AC = true,
                    UseDuressCode = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                },
            };
        }

        /// <summary>
        /// Prints the enum name of Type, CPX230NWB.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
