/*
 * Defines the Lx-family transmitter models and one model grouped under Epx. Each model's
 * constructor fills Counts, the Properties.Support flags, the file names and a Hardware.Matches
 * predicate. The predicates test decoded DeviceHardware fields. Across these models and Epx400
 * they differ in Family, output count or the smart-connector bit, so no two of them can accept the
 * same hardware. The Counts values feed TransmitterDevice name formatting, where
 * BidirectionalInputsOutputs and WiredInputs choose the labels.
 */
using System;
using GaltaLio.Tcl;

namespace GaltaLio.Domain.Device
{
    /// <summary>
    /// Empty grouping base over TransmitterDevice; Lx400xC in this file derives from EpxDevice
    /// instead.
    /// </summary>
    public abstract class LxDevice : TransmitterDevice
    {
    }

    public class Lx20b : LxDevice
    {
        public override DeviceType Type => DeviceType.LX20B;

        /// <summary>
        /// Fills Counts and Properties in one pass. Nothing here reads the hardware; it only
        /// describes what the predicate expects.
        /// </summary>
        public Lx20b()
        {
            // Every model in this file sets Supported to true.
            Supported = true;
            // Five wired inputs and two outputs, matching Inputs == 5 and Outputs == 2 in the
            // predicate. With TamperInput unset, inputs are named IN1 to IN5, and outputs 1 and 2
            // get the OUT form.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 5,
                         WiredOutputs = 2,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                     };

            // Predicate: Family 1, two partitions, DTMF (0x02), RS232 (0x01) and the platform C
            // bit set, two outputs, five inputs, and any modem except TIBBO_EM203A. Outputs == 2
            // alone separates it from every other model here.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    DualSim = true,
                    ExternalPhoneLine = true,
                    PhoneLineNonVolatileEvents = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                    Battery = true,
                    UserCode = true,
                    PSTN = true,
                    SmartConnect = true,
                    AC = true,
                    AdvancedInstaller = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.Partitions == 2
                                    && hw.HasDTMF
                                    && hw.HasRS232
                                    && hw.HasPlatformCBasedModule
                                    && hw.Outputs == 2
                                    && hw.Modem != DeviceModem.TIBBO_EM203A
                                    && hw.Inputs == 5,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "ClassicT",
                BlankFileName = "blank_lx20b",
                EventsFileName = "Events_LX",
            };
        }
    }

    public class Lx2M : LxDevice
    {
        public override DeviceType Type => DeviceType.LX2M;

        public Lx2M()
        {
            Supported = true;
            // Four bidirectional lines plus BidirectionalIO make TransmitterDevice name inputs 1–4
            // and outputs 1–4 with the line templates. Inputs 5–8 keep the IN5–IN8 form, and since
            // 4 ≤ 4, all four outputs are lines.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 8,
                         WiredOutputs = 4,
                         BidirectionalInputsOutputs = 4,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                         ConnectionChannelCustomProfiles = 3,
                     };

            // Predicate: Family 1, two partitions, DTMF, RS232, bidirectional IO (0x4000) and
            // platform C present, smart connector (0x2000) absent, four outputs, eight inputs and
            // a Quectel modem. Four outputs separate it from Lx3NB and LX30b, which need eight.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                    DC = true,
                    UserCode = true,
                    AC = true,
                    BidirectionalIO = true,
                    UsingUsedOutputsInMultiStatus = true,
                    ExternalControlPanelPowerSupplyVoltage = true
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.Partitions == 2
                                    && hw.HasDTMF
                                    && hw.HasRS232
                                    && !hw.HasSmartConnector
                                    && hw.HasBidirectionalIO
                                    && hw.HasPlatformCBasedModule
                                    && hw.Outputs == 4
                                    && hw.Inputs == 8
                                    && hw.Modem == DeviceModem.QUECTEL_MODEM,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "BasicT",
                BlankFileName = "blank_lx2m",
                EventsFileName = "Events_LX",
            };
        }
    }

    public class Lx2nb : LxDevice
    {
        public override DeviceType Type => DeviceType.LX2NB;

        /// <summary>
        /// Unlike Lx20b, it flags DC, SleepWhenLowDcVoltage and ReportDcPowerFailureLongerThan
        /// alongside AC, and leaves out the phone line and PSTN flags.
        /// </summary>
        public Lx2nb()
        {
            Supported = true;
            // ExternalInputs = 2 is kept apart from the four WiredInputs. Without TamperInput or
            // BidirectionalIO, the single output is named in the OUT1 form.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 4,
                         WiredOutputs = 1,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                         ExternalInputs = 2,
                     };

            // The predicate checks no module or soft-module bits at all. Family 1, two partitions,
            // one output, four inputs and any modem except ESPRESSIF_MODEM are enough.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    UserCode = true,
                    SleepWhenLowDcVoltage = true,
                    AC = true,
                    DC = true,
                    AdvancedInstaller = true,
                    NoSiaProtocol = true,
                    ReportDcPowerFailureLongerThan = true
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.Partitions == 2
                                    && hw.Outputs == 1
                                    && hw.Modem != DeviceModem.ESPRESSIF_MODEM
                                    && hw.Inputs == 4,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "ClassicT",
                BlankFileName = "blank_lx2nb",
                EventsFileName = "Events_LX",
            };
        }
    }

    public class LX30b : LxDevice
    {
        public override DeviceType Type => DeviceType.LX30B;

        /// <summary>
        /// SmartConnect is flagged here alongside the smart connector its predicate requires; Lx20b
        /// also flags SmartConnect.
        /// </summary>
        public LX30b()
        {
            Supported = true;
            // Eight bidirectional lines with eight outputs and eight inputs mean that, with
            // BidirectionalIO set, every input and output is named with the line templates.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 8,
                         WiredOutputs = 8,
                         BidirectionalInputsOutputs = 8,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                         ConnectionChannelCustomProfiles = 3,
                     };

            // The predicate differs from Lx3NB only in requiring the smart connector bit (0x2000)
            // rather than its absence. Both need Family 1, two partitions, DTMF, RS232,
            // bidirectional IO, platform C, eight outputs, eight inputs and a Quectel modem.
            // Support here adds four lock types, Grade3, monitor and firmware codes, and
            // non-volatile events.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    ExternalPhoneLine = true,
                    PhoneLineNonVolatileEvents = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                    Locks = new[]
                            {
                                LockType.DefaultsRestoral,
                                LockType.CommunicationParameters,
                                LockType.FirmwareVersionChange,
                                LockType.DeviceStateDisplayment,
                            },
                    DC = true,
                    UserCode = true,
                    PSTN = true,
                    SmartConnect = true,
                    AC = true,
                    BidirectionalIO = true,
                    UsingUsedOutputsInMultiStatus = true,
                    ConnectionChannelProfiles = true,
                    ExternalControlPanelPowerSupplyVoltage = true,
                    FirmwareCode = true,
                    Grade3 = true,
                    MonitorCode = true,
                    NonVolatileEvents = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.Partitions == 2
                                    && hw.HasDTMF
                                    && hw.HasRS232
                                    && hw.HasSmartConnector
                                    && hw.HasBidirectionalIO
                                    && hw.HasPlatformCBasedModule
                                    && hw.Outputs == 8
                                    && hw.Inputs == 8
                                    && hw.Modem == DeviceModem.QUECTEL_MODEM,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "LxConnected",
                BlankFileName = "blank_lx30b",
                EventsFileName = "Events_LX",
            };
        }
    }

    public class Lx3NB : LxDevice
    {
        public override DeviceType Type => DeviceType.LX3NB;

        /// <summary>
        /// Differs from LX30b in Support as well: it sets no phone line, PSTN, SmartConnect, locks
        /// or Grade3 flags, but it does flag SiaIpDc09.
        /// </summary>
        public Lx3NB()
        {
            Supported = true;
            // Same counts as LX30b: eight of each, with all eight lines bidirectional.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 8,
                         WiredOutputs = 8,
                         BidirectionalInputsOutputs = 8,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                         ConnectionChannelCustomProfiles = 3,
                     };

            // The hardware checks mirror LX30b, except that HasSmartConnector must be false, so
            // the smart-connector bit alone decides which of the two models a device is.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    SmsModeAfterFailedConnectionAttempts = true,
                    DC = true,
                    UserCode = true,
                    AC = true,
                    BidirectionalIO = true,
                    UsingUsedOutputsInMultiStatus = true,
                    SiaIpDc09 = true,
                    ConnectionChannelProfiles = true,
                    ExternalControlPanelPowerSupplyVoltage = true
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.Partitions == 2
                                    && hw.HasDTMF
                                    && hw.HasRS232
                                    && !hw.HasSmartConnector
                                    && hw.HasBidirectionalIO
                                    && hw.HasPlatformCBasedModule
                                    && hw.Outputs == 8
                                    && hw.Inputs == 8
                                    && hw.Modem == DeviceModem.QUECTEL_MODEM,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "ClassicT",
                BlankFileName = "blank_lx3nb",
                EventsFileName = "Events_LX",
            };
        }
    }

    /// <summary>
    /// Grouped under EpxDevice rather than LxDevice, though its FamilyType is LX and its predicate
    /// requires Family 1.
    /// </summary>
    public class Lx400xC : EpxDevice
    {
        public override DeviceType Type => DeviceType.LX400XC;

        /// <summary>
        /// Declares five lock types, more than any other model here. These include
        /// TemporarilyBlockAccessAfterFailures, which no other model lists.
        /// </summary>
        public Lx400xC()
        {
            Supported = true;
            // Nine inputs and three outputs like Epx400, plus three custom connection channel
            // profiles, as in Lx2M, LX30b and Lx3NB.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 9,
                         WiredOutputs = 3,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5,
                         ConnectionChannelCustomProfiles = 3,
                     };

            // Predicate: Family 1, platform C, downloading enabled (soft bit 0x200), RS232, DTMF
            // and ringer module (0x1000), Cinterion modem, three outputs, nine inputs and two
            // partitions. It has the same 3-output, 9-input layout as Epx400 but on Family 1. For
            // example, a module word of 0x1003 satisfies the RS232, DTMF and ringer checks
            // together.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                BlankFileName = "blank_lx400xc",
                EventsFileName = "Events_LX",
                LogoImageName = "ClassicT",
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    Locks = new[]
                            {
                                LockType.DefaultsRestoral,
                                LockType.CommunicationParameters,
                                LockType.TemporarilyBlockAccessAfterFailures,
                                LockType.FirmwareVersionChange,
                                LockType.DeviceStateDisplayment,
                            },
                    ExternalPhoneLine = true,
                    PhoneLineNonVolatileEvents = true,
                    DNS = true,
                    DC = true,
                    UserCode = true,
                    ExtendedEthernetValues = true,
                    PSTN = true,
                    MonitorCode = true,
                    FirmwareCode = true,
                    SleepWhenLowDcVoltage = true,
                    Grade3 = true,
                    NonVolatileEvents = true,
                    ReportDcPowerFailureLongerThan = true,
                    ConnectionChannelProfiles = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 1
                                    && hw.HasPlatformCBasedModule
                                    && hw.DownloadingEnabled
                                    && hw.HasRS232
                                    && hw.HasDTMF
                                    && hw.HasRingerModule
                                    && hw.Modem == DeviceModem.CINTERION_MODEM
                                    && hw.Outputs == 3
                                    && hw.Inputs == 9
                                    && hw.Partitions == 2,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                }
            };
        }
    }
}
