/*
 * String parameter at fixed index 32, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetNetworkParametersDns1 : Str16Param
    {
        public CpxEthernetNetworkParametersDns1() : base(32)
        {
            Value = string.Empty;
        }
    }
}
