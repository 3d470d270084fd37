/*
 * A dword parameter built with number 9; the constructor does not assign the static Default of
 * 360000 to Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{

    public class TransmitterSmsLimitsCounterReset : DwordParam
    {
        public static uint Default = 360000;

        public TransmitterSmsLimitsCounterReset() : base(9)
        {
        }
    }
}
