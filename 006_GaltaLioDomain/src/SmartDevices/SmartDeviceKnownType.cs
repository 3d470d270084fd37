/*
 * Known smart device type codes as fixed hex values; several codes can map to one device kind, for
 * example three wallplug values.
 */
namespace GaltaLio.Domain.SmartDevices
{
    public enum SmartDeviceKnownType
    {
        Fibaro_Thermostat = 0x1301,
        Fibaro_Wallplug_1 = 0x0600,
        Fibaro_Wallplug_2 = 0x0602,
        Fibaro_Wallplug_3 = 0x1401,
        Fibaro_Dimmer = 0x0102,
        Fibaro_DoorWindow_1 = 0x0700,
        Fibaro_DoorWindow_2 = 0x0702,
        Fibaro_PIR_1 = 0x0800,
        Fibaro_PIR_2 = 0x0801
    }
}
