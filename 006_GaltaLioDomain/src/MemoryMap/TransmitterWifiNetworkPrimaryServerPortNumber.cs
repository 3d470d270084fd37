/*
 * A Str8Param with the fixed constructor argument 2, also used by
 * TransmitterCellularNetworkPrimaryServerPortNumber.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterWifiNetworkPrimaryServerPortNumber : Str8Param
    {
        public TransmitterWifiNetworkPrimaryServerPortNumber() : base(2) { }
    }
}
