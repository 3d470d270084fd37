/*
 * Numbers the modules a device may carry. The first six, 0 to 5, have Description text that
 * differs from the member name, e.g. GSM_MODEM shows as Modem.
 */
using GaltaLio.Domain.MemoryMap.Params;
using System.ComponentModel;

namespace GaltaLio.Domain.Device
{
    public enum DeviceModule
    {
        [Description("Modem")]
        GSM_MODEM = 0,
        [Description("Wifi")]
        WIFI_MODEM = 1,
        [Description("Ethernet")]
        ETH_PHY = 2,
        [Description("RF433")]
        RADIO_433 = 3,
        [Description("RF868")]
        RADIO_868 = 4,
        [Description("SmartHome")]
        SMART_HOME = 5,

        // Members that no name above stands for.
        CellularEthernetModuleId = 6,
        CsModuleId = 7,
        Wireless916ModuleId = 8
    }
}
