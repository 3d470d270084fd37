/*
 * A dword parameter built with number 2 whose bits are read and set one at a time by index.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterInputLock : DwordParam
    {
        public TransmitterInputLock() : base(2)
        {
        }

        /// <summary>
        /// Index n selects mask 1u &lt;&lt; n, so 3 gives 0b1000. C# masks a uint shift count to
        /// five bits, so index 32 wraps to bit 0.
        /// </summary>
        public bool Get(int index)
        {
            return GetMask((1u << index));
        }

        public void Set(int index, bool value)
        {
            SetMask((1u << index), value);
        }
    }
}
