/*
 * A dword parameter built with number 1 whose individual bits are addressed by index.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterNOInput : DwordParam
    {
        public TransmitterNOInput() : base(1)
        {
        }

        /// <summary>
        /// Builds the one-bit mask 1u &lt;&lt; index for GetMask; index 0 is the lowest bit.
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
