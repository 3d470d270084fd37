/*
 * Dword parameter at fixed index 178 whose value starts at Default, 4320000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxTestInactiveSimCard : DwordParam
    {
        public static readonly uint Default = 4320000;

        public CpxTestInactiveSimCard() : base(178)
        {
            Value = Default;
        }
    }
}
