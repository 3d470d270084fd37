/*
 * Dword bit set at base argument 86, addressed per index: Set(5, true) hands mask 32 to SetMask,
 * and Get(5) checks the same bit.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterLineIsOutput : DwordParam
    {
        public TransmitterLineIsOutput() : base(86)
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
