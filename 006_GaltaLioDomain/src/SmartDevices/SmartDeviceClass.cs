/*
 * Smart device classes valued 0 to 4 in order, with Unknown set apart at 0xFF (255); Unknown's
 * Description is UnknownDevice.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.SmartDevices
{
    public enum SmartDeviceClass
    {
        [Description("Thermostat")]
        Thermostat,

        [Description("Wallplug")]
        Wallplug,

        [Description("Dimmer")]
        Dimmer,

        [Description("DoorWindow")]
        DoorWindow,

        [Description("PIR")]
        PIR,

        [Description("UnknownDevice")]
        Unknown = 0xFF
    }
}
