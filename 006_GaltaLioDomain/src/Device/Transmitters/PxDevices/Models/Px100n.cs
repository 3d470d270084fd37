/*
 * Describes the PX100n model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-3 hardware with 9 inputs, 2 outputs, 2 partitions and no DTMF.
 */
namespace GaltaLio.Domain.Device.Transmitters.PxDevices.Models
{
    /// <summary>
    /// PX100n concrete device class.
    /// </summary>
    public class Px100n : PxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.PX100N;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Px100n()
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
                                      hw.Partitions == 2 &&
                                      hw.HasDTMF == false,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
