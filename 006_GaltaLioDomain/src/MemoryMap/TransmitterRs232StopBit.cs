/*
 * A byte parameter built by passing the fixed number 1 to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232StopBit : ByteParam
    {
        public TransmitterRs232StopBit() : base(1)
        {
        }
    }
}
