/*
 * Dword parameter at index 12. The mutable static Default of 6 * 60 * 1000 = 360000 is not
 * assigned by the constructor.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsLimitsCounterReset : DwordParam
    {
        public CpxSmsLimitsCounterReset()
            : base(12)
        {
        }

        public static uint Default = 6 * 60 * 1000;
    }
}
