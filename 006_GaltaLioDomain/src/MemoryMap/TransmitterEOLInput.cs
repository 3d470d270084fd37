/*
 * Dword at base argument 57, read and written one bit at a time: Get(2) tests mask 4, and Set(2,
 * value) passes that same mask to SetMask.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEOLInput : DwordParam
    {
        public TransmitterEOLInput() : base(57)
        {
        }

        public bool Get(int index)
        {
            return GetMask(1U << index);
        }

        public void Set(int index, bool value)
        {
            SetMask(1U << index, value);
        }
    }
}
