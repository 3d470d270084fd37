/*
 * Describes a device model flagged as not supported, with empty counts, default support flags, no
 * built-in modules and "None" as logo and blank file names, recognised from the reported hardware
 * description.
 */
namespace GaltaLio.Domain.Device.Ag.Models
{
    public class ActiveGuard : AgDevice
    {
        public override DeviceType Type => DeviceType.ActiveGuard;

        public ActiveGuard()
        {
            Supported = false;

            Counts = new DeviceCounts();
            // A family 2 board reporting 9 inputs matches, while one reporting 1 or 5 inputs does
            // not.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.AG,
                Support = new DeviceSupportedProperties(),
                Hardware = new DeviceHardware
                {
                    Matches = hw =>
                        hw.Family == 2 &&
                        hw.Inputs != 5 &&
                        hw.Inputs != 1
                    ,
                    BuiltInModules = new DeviceModule[] {}
                },
                LogoImageName = "None",
                BlankFileName = "None",
            };
        }
    }
}
