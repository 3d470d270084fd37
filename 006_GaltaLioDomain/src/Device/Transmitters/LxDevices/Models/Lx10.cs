/*
 * Describes the LX10 model: it is marked unsupported, keeps default capability counts and default
 * support flags, and its hardware predicate recognizes a family-1 unit with 9 inputs, 2 outputs
 * and 2 partitions, no DTMF, and any modem other than TIBBO_EM203A.
 */
namespace GaltaLio.Domain.Device.Transmitters.LxDevices.Models
{
    /// <summary>
    /// LX10 concrete device class.
    /// </summary>
    public class Lx10 : LxDevice
    {
        /// <summary>
        /// Device type.
        /// </summary>
        public override DeviceType Type => DeviceType.LX10;

        /// <summary>
        /// C'tor.
        /// </summary>
        public Lx10()
        {
            Supported = false;
            // Counts are left at DeviceCounts defaults; XmlDeviceEvents reads them for
            // capability-based event counts, and a result of 0 becomes 1.
            Counts = new DeviceCounts();
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = (hw) => hw.Family == 1 &&
                                      hw.Inputs == 9 &&
                                      hw.Outputs == 2 &&
                                      hw.Partitions == 2 &&
                                      hw.HasDTMF == false &&
                                      hw.Modem != DeviceModem.TIBBO_EM203A,
                    BuiltInModules = new DeviceModule[0]
                },
                LogoImageName = "None",
                BlankFileName = "None"
            };
        }
    }
}
