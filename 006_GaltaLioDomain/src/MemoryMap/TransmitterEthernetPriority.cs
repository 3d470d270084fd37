/*
 * A byte parameter built by passing the fixed number 18 to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEthernetPriority : ByteParam
    {
        public TransmitterEthernetPriority() : base(18)
        {
        }
    }
}
