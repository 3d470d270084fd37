/*
 * String parameter at fixed index 2, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryCellularNetworkDns2 : Str16Param
    {
        public CpxPrimaryCellularNetworkDns2() : base(2)
        {
            Value = string.Empty;
        }
    }
}
