/*
 * Str64Param parameter with base argument 4 and no initial Value assigned.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterNetworkParameterWifiPassword : Str64Param
    {
        public TransmitterNetworkParameterWifiPassword() : base(4)
        {
        }
    }
}
