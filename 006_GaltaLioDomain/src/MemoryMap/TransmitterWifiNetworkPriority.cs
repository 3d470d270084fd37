/*
 * A byte parameter built by passing the fixed number 17 to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterWifiNetworkPriority : ByteParam
    {
        public TransmitterWifiNetworkPriority() : base(17)
        {
        }
    }
}
