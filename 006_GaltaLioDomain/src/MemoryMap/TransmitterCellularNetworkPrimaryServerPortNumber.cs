/*
 * A Str8Param with the fixed constructor argument 2, also used by
 * TransmitterWifiNetworkPrimaryServerPortNumber.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterCellularNetworkPrimaryServerPortNumber : Str8Param
    {
        public TransmitterCellularNetworkPrimaryServerPortNumber() : base(2) { }
    }
}
