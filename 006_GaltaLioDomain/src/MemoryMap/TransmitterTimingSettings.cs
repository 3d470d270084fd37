/*
 * Four dword parameters at consecutive base arguments 22 to 25. Three of them copy a static
 * readonly Default into Value at construction: 30000, 7000 and 1. The attempts-before-backup
 * parameter at 24 assigns nothing.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDisconnectBackupServerAfterTime : DwordParam
    {
        public static readonly uint Default = 30000;

        public TransmitterDisconnectBackupServerAfterTime() : base(22)
        {
            Value = Default;
        }
    }

    public class TransmitterServerBackupIntervalBetweenConnectionAttempts : DwordParam
    {
        public static readonly uint Default = 7000;

        public TransmitterServerBackupIntervalBetweenConnectionAttempts() : base(23)
        {
            Value = Default;
        }
    }

    /// <summary>
    /// Unlike its counterpart at 25, this parameter has no Default field, so its starting Value is
    /// whatever DwordParam sets.
    /// </summary>
    public class TransmitterConectionAttemptsBeforeSwichingToServerBackup : DwordParam
    {
        public TransmitterConectionAttemptsBeforeSwichingToServerBackup() : base(24)
        {
        }
    }

    public class TransmitterConectionAttemptsBeforeSwichingToServerPrimary : DwordParam
    {
        public static readonly uint Default = 1;

        public TransmitterConectionAttemptsBeforeSwichingToServerPrimary() : base(25)
        {
            Value = Default;
        }
    }
}
