/*
 * String parameter at fixed index 35, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetNetworkParametersMask : Str16Param
    {
        public CpxEthernetNetworkParametersMask() : base(35)
        {
            Value = string.Empty;
        }
    }
}
