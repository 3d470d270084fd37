/*
 * Describes the PX100d model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-3 hardware with 9 inputs, 2 or 3 outputs, no DTMF and a dialer.
 */
namespace GaltaLio.Domain.Device.Transmitters.PxDevices.Models
{
    /// <summary>
    /// PX100d concrete device class.
    /// </summary>
    public class Px100d : PxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.PX100D;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Px100d()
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
                                      (hw.Outputs == 2 || hw.Outputs == 3) &&
                                      hw.HasDTMF == false &&
                                      hw.HasDialer,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
