/*
 * Dword parameter at index 7 initialised from the static Default, which evaluates to 7 * 1000 =
 * 7000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxServerBackupIntervalBetweenConnectionAttempts : DwordParam
    {
        public CpxServerBackupIntervalBetweenConnectionAttempts()
            : base(7)
        {
            Value = Default;
        }
        public static readonly uint Default = 7 * 1000;
    }
}
