/*
 * Fourteen Str32Param parameters, each a bare subclass that fixes a base argument and assigns no
 * Value. The arguments run 0 to 4 and 7 to 13, and two pairs share one. The cellular and Wi-Fi
 * primary server addresses both use 3, and the GPRS and Wi-Fi backup addresses both use 4.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterPrimaryNameApn : Str32Param
    {
        public TransmitterPrimaryNameApn() : base(0)
        {
        }
    }

    public class TransmitterPrimaryUserIdApn : Str32Param
    {
        public TransmitterPrimaryUserIdApn() : base(1)
        {
        }
    }

    public class TransmitterPrimaryUserPasswordApn : Str32Param
    {
        public TransmitterPrimaryUserPasswordApn() : base(2)
        {
        }
    }

    public class TransmitterCellularNetworkPrimaryServerAddress : Str32Param
    {
        public TransmitterCellularNetworkPrimaryServerAddress() : base(3)
        {
        }
    }

    /// <summary>
    /// Built with the same base argument 3 as TransmitterCellularNetworkPrimaryServerAddress; only
    /// the type name differs.
    /// </summary>
    public class TransmitterWiFiNetworkPrimaryServerAddress : Str32Param
    {
        public TransmitterWiFiNetworkPrimaryServerAddress() : base(3)
        {
        }
    }

    public class TransmitterGprsServerBackupAddress : Str32Param
    {
        public TransmitterGprsServerBackupAddress() : base(4)
        {
        }
    }

    /// <summary>
    /// Same base argument 4 as TransmitterGprsServerBackupAddress; only the type name tells the two
    /// apart.
    /// </summary>
    public class TransmitterWiFiNetworkBackupServerAddress : Str32Param
    {
        public TransmitterWiFiNetworkBackupServerAddress() : base(4)
        {
        }
    }

    public class TransmitterEthernetPrimaryServerAddress : Str32Param
    {
        public TransmitterEthernetPrimaryServerAddress() : base(7)
        {
        }
    }

    public class TransmitterEthernetBackupServerAddress : Str32Param
    {
        public TransmitterEthernetBackupServerAddress() : base(8)
        {
        }
    }

    /// <summary>
    /// The backup APN trio sits at 9 to 11, after the Ethernet server addresses at 7 and 8, not
    /// next to the primary trio at 0 to 2.
    /// </summary>
    public class TransmitterBackupNameApn : Str32Param
    {
        public TransmitterBackupNameApn() : base(9)
        {
        }
    }

    public class TransmitterBackupUseIdApn : Str32Param
    {
        public TransmitterBackupUseIdApn() : base(10)
        {
        }
    }

    public class TransmitterBackupUserPasswordApn : Str32Param
    {
        public TransmitterBackupUserPasswordApn() : base(11)
        {
        }
    }

    public class TransmitterNetworkParameterWifiName : Str32Param
    {
        public TransmitterNetworkParameterWifiName() : base(12)
        {
        }
    }

    public class TransmitterUserCode : Str32Param
    {
        public TransmitterUserCode() : base(13)
        {
        }
    }
}
