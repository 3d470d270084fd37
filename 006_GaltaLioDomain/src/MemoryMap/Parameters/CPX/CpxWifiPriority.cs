/*
 * Byte parameter at index 0x100, one past the 0xff used for the SMS priority.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWifiPriority : ByteParam
    {
        public CpxWifiPriority()
            : base(0x100)
        {
        }
    }
}
