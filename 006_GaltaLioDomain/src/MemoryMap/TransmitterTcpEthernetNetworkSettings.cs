/*
 * Six dword parameters at base arguments 72 to 75, 78 and 79. Four of them copy a static readonly
 * Default into Value during construction: 1, 6000, 7000 and 30000. The primary-server parameters
 * at 72 and 75 assign nothing.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEthernetPrimaryServerNumberOfConnectionAttempts : DwordParam
    {
        public TransmitterEthernetPrimaryServerNumberOfConnectionAttempts() : base(72)
        {
        }
    }

    public class TransmitterEthernetBackupServerNumberOfConnectionAttempts : DwordParam
    {
        /// <summary>
        /// Public static readonly, and read by each new instance's constructor, so changing it
        /// changes the starting Value of every later instance.
        /// </summary>
        public static readonly uint Default = 1;

        public TransmitterEthernetBackupServerNumberOfConnectionAttempts() : base(73)
        {
            Value = Default;
        }
    }

    public class TransmitterEthernetTestPeriod : DwordParam
    {
        public static readonly uint Default = 6000;

        public TransmitterEthernetTestPeriod() : base(74)
        {
            Value = Default;
        }
    }

    public class TransmitterEthernetPrimaryServerInterval : DwordParam
    {
        public TransmitterEthernetPrimaryServerInterval() : base(75)
        {
        }
    }

    public class TransmitterEthernetBackupServerInterval : DwordParam
    {
        public static readonly uint Default = 7000;

        public TransmitterEthernetBackupServerInterval() : base(78)
        {
            Value = Default;
        }
    }

    public class TransmitterEthernetBackupServerDisconnectAfterTime : DwordParam
    {
        public static readonly uint Default = 30000;

        public TransmitterEthernetBackupServerDisconnectAfterTime() : base(79)
        {
            Value = Default;
        }
    }
}
