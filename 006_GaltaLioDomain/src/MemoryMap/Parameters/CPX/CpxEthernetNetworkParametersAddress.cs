/*
 * String parameter at fixed index 34 whose value starts as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetNetworkParametersAddress : Str16Param
    {
        public CpxEthernetNetworkParametersAddress() : base(34)
        {
            Value = string.Empty;
        }
    }
}
