/*
 * Describes an unsupported LX-family device with empty counts, default support flags, no built-in
 * modules, and "None" as logo and blank file names. It is recognised by hardware family 1
 * reporting 9 inputs, 2 outputs, 2 partitions, no DTMF and the TIBBO_EM203A modem.
 */
namespace GaltaLio.Domain.Device.Transmitters.ExDevices.Models
{
    public class Ex10 : ExDevice
    {
        public override DeviceType Type => DeviceType.EX10;

        public Ex10()
        {
            Supported = false;

            Counts = new DeviceCounts();
            // HasDTMF == false keeps this model apart from Ex20, which needs both DTMF and RS232
            // and also accepts 5 inputs.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = hw =>
                        hw.Family == 1 &&
                        hw.Inputs == 9 &&
                        hw.Outputs == 2 &&
                        hw.Partitions == 2 &&
                        hw.HasDTMF == false &&
                        hw.Modem == DeviceModem.TIBBO_EM203A
                    ,
                    BuiltInModules = new DeviceModule[] {}
                },
                LogoImageName = "None",
                BlankFileName = "None",
            };
        }
    }
}
