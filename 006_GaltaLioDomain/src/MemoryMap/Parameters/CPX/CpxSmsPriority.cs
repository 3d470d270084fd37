/*
 * Byte parameter bound to fixed index 0xff; the constructor sets no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPriority : ByteParam
    {
        public CpxSmsPriority()
            : base(0xff)
        {
        }
    }
}
