/*
 * Dword bit set at base argument 56; index n becomes mask 1U << n, and because C# uses only five
 * bits of a uint shift count, index 33 addresses bit 1.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterInputDelayed : DwordParam
    {
        public TransmitterInputDelayed() : base(56)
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
