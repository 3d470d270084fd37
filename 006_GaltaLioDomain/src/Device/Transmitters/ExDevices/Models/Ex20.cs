/*
 * Describes an unsupported LX-family device with empty counts, default support flags, no built-in
 * modules, and "None" as logo and blank file names. It is recognised by hardware family 1 with
 * DTMF, RS232 and the TIBBO_EM203A modem.
 */
namespace GaltaLio.Domain.Device.Transmitters.ExDevices.Models
{
    public class Ex20 : ExDevice
    {
        public override DeviceType Type => DeviceType.EX20;

        public Ex20()
        {
            Supported = false;

            Counts = new DeviceCounts();
            // Both 5 and 9 inputs pass here. A family 1 board with DTMF but no RS232 matches
            // neither this model nor Ex10, which requires HasDTMF false.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = (hw) =>
                        hw.Family == 1 &&
                        (hw.Inputs == 5 || hw.Inputs == 9) &&
                        hw.Outputs == 2 &&
                        hw.Partitions == 2 &&
                        hw.HasDTMF == true &&
                        hw.HasRS232 == true &&
                        hw.Modem == DeviceModem.TIBBO_EM203A
                    ,
                    BuiltInModules = new DeviceModule[] {},
                },
                LogoImageName = "None",
                BlankFileName = "None",
            };
        }
    }
}
