/*
 * Describes the PX200nb model, the fully specified PX variant: it is marked supported and sets
 * capability counts, support flags, a parameter, memory size, logo, blank file and events file.
 * Its predicate accepts family-3 hardware with 9 inputs, 2 outputs, DTMF and a platform-C-based
 * module.
 */
namespace GaltaLio.Domain.Device.Transmitters.PxDevices.Models
{
    /// <summary>
    /// PX200nb concrete device class.
    /// </summary>
    public class Px200nb : PxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.PX200NB;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Px200nb()
        {
            Supported = true;

            // These counts feed XmlDeviceEvents.GetCaps: InputCount gives 9, OutputCount 2 and
            // PartitionCount 2, while WirelessOutputCount and RemoteDeviceCaps read fields left at
            // their defaults.
            Counts = new DeviceCounts
            {
                WiredInputs = 9,
                WiredOutputs = 2,
                Partitions = 2,
                SmsForwards = 5,
                SmsMessagesTotal = 2000,
                SmsCustomMessageLength = 160,
                SmsStatusMessagesTotal = 160,
                SmsNotifications = 5,
                AuthorizedSmsPhoneNumbers = 5,
                ExternalInputs = 2,
                WiredOutputPhoneNumbers = 10,
                ConnectionChannelCustomProfiles = 3
            };

            // Unlike the unsupported models, this one names an events file, Events_LX, and sets
            // MonitorOutputOffset to 1.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.PX,
                Parameters = new DeviceParameters
                {
                    MonitorOutputOffset = 1
                },
                Support = new DeviceSupportedProperties
                {
                    CellularNetwork = true,
                    SmsMode = true,
                    UserCode = true,
                    ExternalPhoneLine = true,
                    TamperInput = true,
                    SleepWhenBatteryVoltageLessThan = true,
                    AC = true,
                    Battery = true,
                    NewWiredOutputPhoneNumbers = true,
                    AdvancedInstaller = true,
                    ConnectionChannelProfiles = true
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680U,
                    Matches = (hw) => hw.Family == 3 &&
                                      hw.Inputs == 9 &&
                                      hw.Outputs == 2 &&
                                      hw.HasDTMF == true &&
                                      hw.HasPlatformCBasedModule == true,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "PowerT",
                BlankFileName = "blank_px200nb",
                EventsFileName = "Events_LX"
            };
        }
    }
}
