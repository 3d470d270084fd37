/*
 * Dword parameter at index 3 with a hard-coded initial value of 70.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxServerIntervalBetweenConnectionAttempts : DwordParam
    {
        public CpxServerIntervalBetweenConnectionAttempts()
            : base(3)
        {
            Value = 70;
        }
    }
}
