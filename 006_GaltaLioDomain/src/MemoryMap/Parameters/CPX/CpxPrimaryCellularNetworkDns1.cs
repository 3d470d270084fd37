/*
 * String parameter at fixed index 1, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryCellularNetworkDns1 : Str16Param
    {
        public CpxPrimaryCellularNetworkDns1() : base(1)
        {
            Value = string.Empty;
        }
    }
}
