/*
 * Describes the WX2nb model: marked supported, with 4 wired inputs, 1 wired output, 2 partitions
 * and 2 external inputs, Wi-Fi-only support flags, and the Events_LX events file. It is grouped
 * under the LX family type, and its predicate accepts family-1 hardware with 4 inputs, 1 output, 2
 * partitions and an ESPRESSIF_MODEM modem.
 */
namespace GaltaLio.Domain.Device.Transmitters.WxDevices.Models
{
    /// <summary>
    /// WX2nb concrete device class.
    /// </summary>
    public class Wx2nb : WxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.WX2NB;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Wx2nb()
        {
            Supported = true;

            // For capability-based event counts, InputCount gives 4, OutputCount 1 and
            // PartitionCount 2.
            Counts = new DeviceCounts
            {
                WiredInputs = 4,
                WiredOutputs = 1,
                Partitions = 2,
                ExternalInputs = 2
            };

            // FamilyType is LX even though the class derives from WxDevice.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties
                {
                    UserCode = true,
                    SleepWhenLowDcVoltage = true,
                    Wifi = true,
                    NoGsm = true,
                    AC = true,
                    DC = true,
                    AdvancedInstaller = true,
                    OutputStatusFromStatusEvent = true,
                    OnlyWifiChannel = true
                },
                Hardware = new DeviceHardware()
                {
                    MemorySize = 7680U,
                    Matches = (hw) => hw.Family == 1 &&
                                      hw.Inputs == 4 &&
                                      hw.Outputs == 1 &&
                                      hw.Partitions == 2 &&
                                      hw.Modem == DeviceModem.ESPRESSIF_MODEM,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "BasicT",
                BlankFileName = "blank_wx2nb",
                EventsFileName = "Events_LX"
            };
        }
    }
}
