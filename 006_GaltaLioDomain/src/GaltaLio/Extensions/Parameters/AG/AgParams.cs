using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Extensions.Parameters.AG
{
    /// <summary>Test period of cellular network</summary>
    public class AgCellularNetworkTestPeriod : DwordParam
    {
        /// <summary>
        /// 0x1770 = 6000; the unit is set by the panel firmware, not here.
        /// </summary>
        public static readonly uint Default = 0x1770;

        /// <summary>
        /// The identifier passed to the base ties this class to one slot in the panel's parameter
        /// list, so every class here must pass a different one.
        /// </summary>
        public AgCellularNetworkTestPeriod() : base((int) ParameterList.AgCellularNetworkTestPeriod)
        {
            Value = Default;
        }
    }

    /// <summary>Time between connection attempts to the primary server</summary>
    public class AgServerIntervalBetweenConnectionAttempts : DwordParam
    {
        /// <summary>
        /// No default is set, so the value stays at whatever DwordParam starts with.
        /// </summary>
        public AgServerIntervalBetweenConnectionAttempts() : base((int) ParameterList.AgServerIntervalBetweenConnectionAttempts)
        {
        }
    }

    /// <summary>Time between connection attempts to the backup server</summary>
    public class AgServerBackupIntervalBetweenConnectionAttempts : DwordParam
    {
        /// <summary>
        /// 0x1B58 = 7000, 1000 more than the test period default.
        /// </summary>
        public static readonly uint Default = 0x1B58;

        public AgServerBackupIntervalBetweenConnectionAttempts() : base((int) ParameterList.AgServerBackupIntervalBetweenConnectionAttempts)
        {
            Value = Default;
        }
    }

    /// <summary>The number of attempts to connect to the primary server before switching to the backup server</summary>
    public class AgConectionAttemptsBeforeSwichingToServerBackup : DwordParam
    {
        /// <summary>
        /// No default is set here, unlike the backup-to-primary count.
        /// </summary>
        public AgConectionAttemptsBeforeSwichingToServerBackup() : base((int) ParameterList.AgConectionAttemptsBeforeSwichingToServerBackup)
        {
        }
    }

    /// <summary>The number of attempts to connect to the backup server before switching to the primary server</summary>
    public class AgConectionAttemptsBeforeSwichingToServerPrimary : DwordParam
    {
        /// <summary>
        /// One failed attempt on the backup server is enough to switch back to the primary.
        /// </summary>
        public static readonly uint Default = 0x01;

        public AgConectionAttemptsBeforeSwichingToServerPrimary() : base((int) ParameterList.AgConectionAttemptsBeforeSwichingToServerPrimary)
        {
            Value = Default;
        }
    }

    /// <summary>Cellular network settings: DNS 1</summary>
    public class AgCellularNetworkNetworkParametersDns1 : Str16Param
    {
        /// <summary>
        /// The DNS fields are 16-character string parameters, so a longer value does not fit the
        /// field.
        /// </summary>
        public AgCellularNetworkNetworkParametersDns1() : base((int) ParameterList.AgCellularNetworkNetworkParametersDns1)
        {
        }
    }

    /// <summary>Cellular network settings: DNS 2</summary>
    public class AgCellularNetworkNetworkParametersDns2 : Str16Param
    {
        public AgCellularNetworkNetworkParametersDns2() : base((int) ParameterList.AgCellularNetworkNetworkParametersDns2)
        {
        }
    }

    /// <summary>Cellular network settings: Main server IP address</summary>
    public class AgCellularNetworkPrimaryServerAddress : Str32Param
    {
        /// <summary>
        /// Server addresses use a 32-character field, which leaves room for host names as well as
        /// dotted IPs.
        /// </summary>
        public AgCellularNetworkPrimaryServerAddress() : base((int) ParameterList.AgCellularNetworkPrimaryServerAddress)
        {
        }
    }

    /// <summary>Cellular network settings: IP address of reserve server</summary>
    public class AgCellularNetworkBackupServerAddress : Str32Param
    {
        public AgCellularNetworkBackupServerAddress() : base((int) ParameterList.AgCellularNetworkBackupServerAddress)
        {
        }
    }

    /// <summary>Cellular network settings: Main server port number</summary>
    public class AgCellularNetworkPrimaryServerPortNumber : Str8Param
    {
        /// <summary>
        /// The port is kept as an 8-character string, not a number, so it is written to the panel
        /// as text.
        /// </summary>
        public AgCellularNetworkPrimaryServerPortNumber() : base((int) ParameterList.AgCellularNetworkPrimaryServerPortNumber)
        {
        }
    }

    /// <summary>Cellular network settings: Reserve server port number</summary>
    public class AgCellularNetworkBackupServerPortNumber : Str8Param
    {
        public AgCellularNetworkBackupServerPortNumber() : base((int) ParameterList.AgCellularNetworkBackupServerPortNumber)
        {
        }
    }
}
