/*
 * Byte parameter bound to fixed index 0xfd; the constructor sets no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPriority : ByteParam
    {
        public CpxEthernetPriority()
            : base(0xfd)
        {
        }
    }
}
