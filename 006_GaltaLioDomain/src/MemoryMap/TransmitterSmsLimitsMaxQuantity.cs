/*
 * A dword parameter built with number 8 that publishes a static Default of 10, which its
 * constructor does not apply.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsLimitsMaxQuantity : DwordParam
    {
        public static uint Default = 10;
        public TransmitterSmsLimitsMaxQuantity() : base(8)
        {
        }
    }
}
