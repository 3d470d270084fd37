/*
 * Describes the LX20 model: marked unsupported with default counts and support flags. Its
 * predicate accepts family-1 hardware with 5 or 9 inputs, 2 outputs, 2 partitions, DTMF, RS232, no
 * platform-C-based module, a modem other than TIBBO_EM203A, and flash of any size but 262144.
 */
namespace GaltaLio.Domain.Device.Transmitters.LxDevices.Models
{
    /// <summary>
    /// LX20 concrete device class.
    /// </summary>
    public class Lx20 : LxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.LX20;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Lx20()
        {
            Supported = false;
            Counts = new DeviceCounts();
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = (hw) =>
                    {
                        // Matches the same fields as LX20s except flash: LX20s requires exactly
                        // 256 * 1024 = 262144, and this predicate requires anything else, so no
                        // unit satisfies both.
                        return hw.Family == 1 &&
                               (hw.Inputs == 5 || hw.Inputs == 9) &&
                               hw.Outputs == 2 &&
                               hw.Partitions == 2 &&
                               hw.HasDTMF == true &&
                               hw.HasRS232 == true &&
                               hw.HasPlatformCBasedModule == false &&
                               hw.Flash != (256 * 1024) &&
                               hw.Modem != DeviceModem.TIBBO_EM203A;
                    },
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
