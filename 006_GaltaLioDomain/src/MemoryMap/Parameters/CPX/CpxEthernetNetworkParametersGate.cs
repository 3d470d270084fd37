/*
 * String parameter at fixed index 36, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetNetworkParametersGate : Str16Param
    {
        public CpxEthernetNetworkParametersGate() : base(36)
        {
            Value = string.Empty;
        }
    }
}
