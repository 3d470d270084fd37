/*
 * Smart device manufacturers as fixed hex codes, each with a Description repeating its name.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.SmartDevices
{
    public enum SmartDeviceManufacturer
    {
        [Description("Fibaro")]
        Fibaro = 0x010F,

        [Description("Eurotronics")]
        Eurotronics = 0x0148,

        [Description("Siterwell")]
        Siterwell = 0x0266
    }
}
