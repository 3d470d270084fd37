/*
 * Dword parameter at index 11. The mutable static Default of 10 is not assigned by the
 * constructor.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsLimitsMaxQuantity : DwordParam
    {
        public CpxSmsLimitsMaxQuantity()
            : base(11)
        {
        }

        public static uint Default = 10;
    }
}
