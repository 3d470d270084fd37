/*
 * Dword parameter at index 6 initialised from the static Default, which evaluates to 30 * 1000 =
 * 30000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxDisconnectBackupServerAfterTime : DwordParam
    {
        public CpxDisconnectBackupServerAfterTime()
            : base(6)
        {
            Value = Default;
        }
        public static readonly uint Default = 30 * 1000;
    }
}
