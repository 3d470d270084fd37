/*
 * Describes the LX1nb model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-1 hardware with 4 inputs, 2 outputs, 2 partitions, no DTMF and a
 * platform-C-based module.
 */
namespace GaltaLio.Domain.Device.Transmitters.LxDevices.Models
{
    /// <summary>
    /// LX1nb concrete device class.
    /// </summary>
    public class Lx1nb : LxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.LX1NB;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Lx1nb()
        {
            Supported = false;
            Counts = new DeviceCounts();
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = (hw) => hw.Family == 1 &&
                                      hw.Inputs == 4 &&
                                      hw.Outputs == 2 &&
                                      hw.Partitions == 2 &&
                                      hw.HasPlatformCBasedModule == true && 
                                      hw.HasDTMF == false,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
