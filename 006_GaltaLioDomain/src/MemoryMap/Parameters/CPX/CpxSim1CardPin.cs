/*
 * String parameter at fixed index 0 that starts with a fixed four-character default.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSim1CardPin : Str16Param
    {
        public CpxSim1CardPin() : base(0)
        {
            Value = "1111";
        }
    }
}
