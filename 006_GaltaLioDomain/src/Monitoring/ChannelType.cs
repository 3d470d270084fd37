using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Monitoring
{
    /// <summary>
    /// Values are implicit from 0. Sms is the default.
    /// </summary>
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
        Cs14 = 4,

        // The names other parts use for the members above.
        [Description("SMS")]
        SMS = Sms,
        [Description("SMS")]
        GSM = Sms,
        [Description("SMS")]
        Gsm = Sms,
        [Description("SMS")]
        SmsMode = Sms,
        [Description("SMS")]
        SmsModeChannel = Sms,
        [Description("CellularNetwork")]
        Cellular = CellularNetwork,
        [Description("CellularNetwork")]
        NET = CellularNetwork,
        [Description("CellularNetwork")]
        Gprs = CellularNetwork,
        [Description("CellularNetwork")]
        GPRS = CellularNetwork,
        [Description("CellularNetwork")]
        MobileNetwork = CellularNetwork,
        [Description("Wifi")]
        WIFI = Wifi,
        [Description("Ethernet")]
        LanEthernet = Ethernet
    }
}
