/*
 * Describes a supported CPX control panel variant with the RADIO_868 built-in module, 4
 * partitions, 4 wired and 8 wireless outputs, 56 wireless inputs, and counts for smart devices,
 * smart tags, rules and smart home sectors. Its support set adds smart home configuration, Wi-Fi,
 * Ethernet, dual SIM, PirCam, a photo server and extension modules. It recognises family 6
 * hardware with ISM and platform-C modules reporting model 2 with 4 partitions, 4 outputs and 8
 * inputs. It can import from every other CPX type defined here and names a minimum recommended
 * firmware version from Constants.
 */
using GaltaLio.Domain.RemoteController;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx300w : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX300W;

        public Cpx300w()
        {
            Supported = true;

            // WirelessInputs is 8 * 7 = 56. With WiredOutputs 4 and WirelessOutputs 8,
            // WirelessOutputIdToNumber maps id 0 to 5, id 7 to 7 + 4 + 1 = 12, and id 8 to 0.
            // WirelessOutputNumberToId(12) gives 7 and 13 gives 0. WiredKeypads is set to 0
            // explicitly, while WirelessKeypads is 8.
            Counts = new DeviceCounts
            {
                WirelessKeypads = 8,
                WirelessInputs = 8 * 7,
                WirelessInputsDetectorsPircam = 8,
                WiredInputs = 8,
                WiredOutputs = 4,
                Partitions = 4,
                RemoteControllers = 32,
                SmartTags = 32,
                WirelessOutputs = 8,
                Users = 32,
                SmsForwards = 2,
                SmsMessagesTotal = 64,
                SmsCustomMessageLength = 31,
                SmsNotifications = 10,
                AuthorizedSmsPhoneNumbers = 5,
                SmartDevices = 16,
                WiredKeypads = 0,
                Rules = 20,
                SmartHomeSectors = 16,
                SmartHomeTestSectors = 1,
                SmartHomeTriggersPerModel = 3,
                SmartHomeActionsPerModel = 5,
            };
            // MemorySize and RecvBufferSize equal those of Cpx230nwb, 15872 and 345. The Model ==
            // 2 check keeps this model apart from Cpx200nwb and Cpx220nwb, and the 4/4/8 layout
            // keeps it apart from Cpx230nwb. Remote buttons drive outputs 1 to 4, matching
            // WiredOutputs = 4. UserRecordSizeInNVTable is 52, where every other CPX model uses
            // 20, and the locks add EmbeddedWWWServer.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                BlankFileName = "blank_cpx300w",
                EventsFileName = "Events_CPX",
                LogoImageName = "AvaPro",
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680 * 2 + 512,
                    Matches = hw =>
                        hw.Family == 6 &&
                        hw.HasISM == true &&
                        hw.HasPlatformCBasedModule == true &&
                        hw.Model == 2 &&
                        hw.Partitions == 4 &&
                        hw.Outputs == 4 &&
                        hw.Inputs == 8
                    ,
                    RecvBufferSize = 256 + 89,
                    BuiltInModules = new[] { DeviceModule.RADIO_868 },
                },
                CanImportFrom = new[]
                {
                    DeviceType.CPX200N,
                    DeviceType.CPX200NB,
                    DeviceType.CPX200NW,
                    DeviceType.CPX200NWB,
                    DeviceType.CPX220NWB,
                    DeviceType.CPX230NWB,
                },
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
                    ButtonFunction.Out4On,
                    ButtonFunction.Out1Off,
                    ButtonFunction.Out2Off,
                    ButtonFunction.Out3Off,
                    ButtonFunction.Out4Off,
                },
                UserRecordSizeInNVTable = 52,
                Support = new DeviceSupportedProperties
                {
                    SmartDevices = true,
                    AvaKey = true,
                    PirCam = true,
                    WirelessSirenWithZones = true,
                    DualSim = true,
                    PhotoServer = true,
                    ChannelPriorities = true,
                    WirelessDevice = true,
                    RemoteController = true,
                    WirelessKeypad = true,
                    TEOL = true,
                    SnapL = true,
                    ExtensionModules = true,
                    AlarmUsingLED = true,
                    UserNewSnapCommands = true,
                    UserCategory = true,
                    UserName = true,
                    UserNameInMemoryMap = true,
                    Battery = true,
                    ContactId = true,
                    Ethernet = true,
                    SmsMode = true,
                    Wifi = true,
                    CellularNetwork = true,
                    Locks = new[]
                    {
                        LockType.Premises,
                        LockType.DefaultsRestoral,
                        LockType.CommunicationParameters,
                        LockType.EmbeddedWWWServer,
                    },
                    AlarmHistoryNotificationDisabling = true,
                    ControlPanelSettingsKeypadAndRemotesBothSupported = true,
                    AlarmMemory = true,
                    SmsMessageAutoNumber = true,
                    UsingUsedOutputsInMultiStatus = true,
                    UsingUsedPartitionsInMultiStatus = true,
                    NotUsingAllEventsForTimeUpdate = true,
                    SmartHomeConfiguration = true,
                    EmiJsonConfiguration = true,
                    PartitionAutoArming = true,
                    AC = true,
                    QuickArming = true,
                    AccessCodeLength = true,
                    PreventArming = true,
                    UseDuressCode = true,
                    EmergencyButtons = true,
                    NewWirelessKeypad = true,
                },
                MinimumRecommendedFirmwareVersion = Constants.FirmwareCompatibility_CPX300W,
            };
        }

        /// <summary>
        /// Prints the enum name of Type, CPX300W.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
