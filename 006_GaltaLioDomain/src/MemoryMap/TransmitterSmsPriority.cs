/*
 * A byte parameter built with the fixed number 20 passed to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsPriority : ByteParam
    {
        public TransmitterSmsPriority() : base(20)
        {
        }
    }
}
