/*
 * Describes the PX200n model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-3 hardware with 9 inputs, 2 outputs, DTMF and no platform-C-based
 * module.
 */
namespace GaltaLio.Domain.Device.Transmitters.PxDevices.Models
{
    /// <summary>
    /// PX200n concrete device class.
    /// </summary>
    public class Px200n : PxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.PX200N;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Px200n()
        {
            Supported = false;
            Counts = new DeviceCounts();
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.PX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = (hw) => hw.Family == 3 &&
                                      hw.Inputs == 9 &&
                                      hw.Outputs == 2 &&
                                      hw.HasDTMF == true &&
                                      hw.HasPlatformCBasedModule == false,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
