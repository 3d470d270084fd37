/*
 * Describes the LX20gl model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-1 hardware with 3 inputs, 3 outputs, DTMF and a dialer, where the
 * dialer or the server is disabled.
 */
namespace GaltaLio.Domain.Device.Transmitters.LxDevices.Models
{
    /// <summary>
    /// LX20gl concrete device class.
    /// </summary>
    public class Lx20gl : LxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.LX20GL;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Lx20gl()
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
                                      hw.Inputs == 3 &&
                                      hw.Outputs == 3 &&
                                      hw.HasDTMF == true && 
                                      hw.HasDialer == true &&
                                      (hw.DialerDisabled == true || hw.ServerDisabled == true),
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
