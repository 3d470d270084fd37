/*
 * Byte parameter at index 0x42 with a hard-coded initial value of 4.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxUserCodeLength : ByteParam
    {
        public CpxUserCodeLength()
            : base(0x42)
        {
            Value = 4;
        }
    }
}
