/*
 * Dword parameter at index 1 with a hard-coded initial value of 6000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxGprsTestPeriod : DwordParam
    {
        public CpxGprsTestPeriod()
            : base(1)
        {
            Value = 6000;
        }
    }
}
