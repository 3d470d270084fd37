/*
 * A byte parameter constructed by passing the fixed number 19 to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterCellularNetworkPriority : ByteParam
    {
        public TransmitterCellularNetworkPriority() : base(19)
        {
        }
    }
}
