/*
 * Names extra device states with implicit values Service = 0, Malfunction = 1 and BatteryLow = 2.
 */
namespace GaltaLio.Domain.Monitor
{
    public enum MonitorDeviceExtraState
    {
        Service,

        Malfunction,

        BatteryLow
    }
}
