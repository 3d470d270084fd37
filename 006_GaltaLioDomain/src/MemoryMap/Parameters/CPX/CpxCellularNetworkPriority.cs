/*
 * Byte parameter bound to fixed index 0xfe; the constructor sets no initial value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCellularNetworkPriority : ByteParam
    {
        public CpxCellularNetworkPriority()
            : base(0xfe)
        {
        }
    }
}
