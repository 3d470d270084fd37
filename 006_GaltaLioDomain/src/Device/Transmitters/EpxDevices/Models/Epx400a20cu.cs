/*
 * Describes a supported LX-family device with 9 wired inputs, 3 wired outputs, 2 partitions and
 * large SMS limits, using the LX events file. Its support set covers cellular, Ethernet, PSTN with
 * an external phone line, DNS, Grade3, and both AC and DC. It recognises family 3 hardware with a
 * dialer and platform-C based module, downloading enabled, BatterySupervisorDisable set, a modem
 * other than ZTE_AC2726, 3 outputs and 9 inputs.
 */
namespace GaltaLio.Domain.Device.Transmitters.EpxDevices.Models
{
    public class Epx400a20cu : EpxDevice
    {
        public override DeviceType Type => DeviceType.EPX400A20CU;

        public Epx400a20cu()
        {
            Supported = true;

            // No user, keypad or wireless counts are given, so those keep DeviceCounts defaults.
            // SMS messages total 2000, custom messages are 160 long, and there are 160 status
            // messages.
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
                AuthorizedSmsPhoneNumbers = 5
            };
            // BatterySupervisorDisable == true is the hardware test that keeps this model apart
            // from Epx400xC, which requires false plus a ringer module. This model sets no Battery
            // support flag but sets DC and SettingsSavedByWiredConnectionOnly. Its locks lack
            // TemporarilyBlockAccessAfterFailures, which Epx400xC adds.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                BlankFileName = "blank_epx400a20cu",
                EventsFileName = "Events_LX",
                LogoImageName = "EpxPro",
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    Ethernet = true,
                    ChannelPriorities = true,
                    Locks = new[]
                    {
                        LockType.DefaultsRestoral,
                        LockType.CommunicationParameters,
                        LockType.EmbeddedWWWServer,
                        LockType.FirmwareVersionChange,
                        LockType.DeviceStateDisplayment,
                    },
                    ExternalPhoneLine = true,
                    PhoneLineNonVolatileEvents = true,
                    DNS = true,
                    UserCode = true,
                    ExtendedEthernetValues = true,
                    PSTN = true,
                    MonitorCode = true,
                    FirmwareCode = true,
                    Grade3 = true,
                    NonVolatileEvents = true,
                    AC = true,
                    DC = true,
                    SettingsSavedByWiredConnectionOnly = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw =>
                        hw.Family == 3 &&
                        hw.HasDialer == true &&
                        hw.HasPlatformCBasedModule == true &&
                        hw.DownloadingEnabled == true &&
                        hw.BatterySupervisorDisable == true &&
                        hw.Modem != DeviceModem.ZTE_AC2726 &&
                        hw.Outputs == 3 &&
                        hw.Inputs == 9
                    ,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[] {},
                }
            };
        }
    }
}
