/*
 * A byte parameter built by passing the fixed number 5 to ByteParam, with no extra members.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232BufferFlushingAfterReceivingAsciiCharacter : ByteParam
    {
        public TransmitterRs232BufferFlushingAfterReceivingAsciiCharacter() : base(5)
        {
        }
    }
}
