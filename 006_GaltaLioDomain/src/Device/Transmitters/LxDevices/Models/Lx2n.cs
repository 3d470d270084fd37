/*
 * Describes the LX2n model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-1 hardware with 2 inputs, 1 output and 2 partitions, with no test on
 * DTMF, modem or modules.
 */
namespace GaltaLio.Domain.Device.Transmitters.LxDevices.Models
{
    /// <summary>
    /// LX2n concrete device class.
    /// </summary>
    public class Lx2n : LxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.LX2N;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Lx2n()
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
                                      hw.Inputs == 2 &&
                                      hw.Outputs == 1 &&
                                      hw.Partitions == 2,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
