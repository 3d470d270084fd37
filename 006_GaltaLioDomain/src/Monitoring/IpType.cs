using System.ComponentModel;

namespace GaltaLio.Domain.Monitoring
{
    /// <summary>
    /// Addressing mode. Static is 0, the default.
    /// </summary>
    public enum IpType
    {
        [Description("Static")]
        Static,
        [Description("DHCP")]
        DHCP,

        // The names other parts use for the members above.
        [Description("Static")]
        Fixed = Static,
        [Description("Static")]
        StaticIP = Static,
        [Description("Static")]
        Manual = Static,
        [Description("DHCP")]
        Dhcp = DHCP,
        [Description("DHCP")]
        Dynamic = DHCP
    }
}
