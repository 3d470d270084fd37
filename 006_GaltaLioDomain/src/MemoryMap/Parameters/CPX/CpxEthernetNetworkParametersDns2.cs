/*
 * String parameter at fixed index 33, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetNetworkParametersDns2 : Str16Param
    {
        public CpxEthernetNetworkParametersDns2() : base(33)
        {
            Value = string.Empty;
        }
    }
}
