/*
 * Static is 0, and so the default value; DHCP is 1. Both carry Description text.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Monitoring
{
    public enum IpType
    {
        [Description("Static")]
        Static,
        [Description("DHCP")]
        DHCP
    }
}
