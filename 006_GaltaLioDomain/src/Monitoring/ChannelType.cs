/*
 * Names channel kinds from Sms = 0 to Ethernet = 3. Cs14 = 4 continues the sequence, without a
 * Description.
 */
using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Monitoring
{
    public enum ChannelType
    {
        [Description("SMS")]
        Sms,
        [Description("CellularNetwork")]
        CellularNetwork,
        [Description("Wifi")]
        Wifi,
        [Description("Ethernet")]
        Ethernet,

        // Members that no name above stands for.
        Cs14 = 4
    }
}
