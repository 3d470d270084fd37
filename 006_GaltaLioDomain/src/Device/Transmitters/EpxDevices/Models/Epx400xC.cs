/*
 * Describes a supported LX-family device with the wired, partition and SMS counts of Epx400a20cu
 * plus 3 custom connection channel profiles. Its support set adds battery, sleep below a battery
 * voltage, connection channel profiles and dual path. It recognises family 3 hardware with a
 * dialer, a platform-C based module, downloading enabled, BatterySupervisorDisable false, a ringer
 * module, a modem other than ZTE_AC2726, 3 outputs and 9 inputs.
 */
namespace GaltaLio.Domain.Device.Transmitters.EpxDevices.Models
{
    public class Epx400xC : EpxDevice
    {
        public override DeviceType Type => DeviceType.EPX400XC;

        public Epx400xC()
        {
            Supported = true;

            // ConnectionChannelCustomProfiles = 3 pairs with the ConnectionChannelProfiles support
            // flag below; Epx400a20cu sets neither.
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
            // A family 3 board with BatterySupervisorDisable false but no ringer module matches
            // neither this model nor Epx400a20cu, which needs BatterySupervisorDisable true. The
            // locks add TemporarilyBlockAccessAfterFailures to the Epx400a20cu set. Unlike that
            // model, DC and SettingsSavedByWiredConnectionOnly are not set here.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                BlankFileName = "blank_epx400xc",
                EventsFileName = "Events_LX",
                LogoImageName = "DualPowerT",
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
                        LockType.TemporarilyBlockAccessAfterFailures,
                        LockType.FirmwareVersionChange,
                        LockType.DeviceStateDisplayment,
                    },
                    ExternalPhoneLine = true,
                    PhoneLineNonVolatileEvents = true,
                    DNS = true,
                    Battery = true,
                    UserCode = true,
                    ExtendedEthernetValues = true,
                    PSTN = true,
                    MonitorCode = true,
                    FirmwareCode = true,
                    SleepWhenBatteryVoltageLessThan = true,
                    Grade3 = true,
                    NonVolatileEvents = true,
                    AC = true,
                    ConnectionChannelProfiles = true,
                    DualPath = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw =>
                        hw.Family == 3 &&
                        hw.HasDialer == true &&
                        hw.HasPlatformCBasedModule == true &&
                        hw.DownloadingEnabled == true &&
                        hw.BatterySupervisorDisable == false &&
                        hw.HasRingerModule == true &&
                        hw.Modem != DeviceModem.ZTE_AC2726 &&
                        hw.Outputs == 3 &&
                        hw.Inputs == 9
                    ,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[] {},
                },
            };
        }
    }
}
