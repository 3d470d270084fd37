/*
 * Dword parameter at index 4 with a hard-coded initial value of 1.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsModeAfterUnsuccessulgAttempts : DwordParam
    {
        public CpxSmsModeAfterUnsuccessulgAttempts()
            : base(4)
        {
            Value = 1;
        }
    }
}
