/*
 * Dword parameter at fixed index 171 whose value starts at Default, 1, each time an instance is
 * built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetBackupServerNumberOfConnectionAttempts : DwordParam
    {
        public static readonly uint Default = 1;

        public CpxEthernetBackupServerNumberOfConnectionAttempts() : base(171)
        {
            Value = Default;
        }
    }
}
