/*
 * A byte parameter whose constructor passes the fixed number 21 to ByteParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterBadCodeAttempts : ByteParam
    {
        public TransmitterBadCodeAttempts() : base(21)
        {
        }
    }
}
