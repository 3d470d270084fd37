/*
 * Byte parameter at index 0x40 read as a lock flag: any nonzero byte reads as locked, and writing
 * stores exactly 1 or 0.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCommunicationParametersLock : ByteParam
    {
        public bool IsLock
        {
            get => Value != 0;
            set => Value = value ? (byte)1 : (byte)0;
        }

        public CpxCommunicationParametersLock()
            : base(0x40)
        {
        }
    }
}
