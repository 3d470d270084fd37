/*
 * Dword bit set at base argument 87, one bit per index through GetMask and SetMask; index 0 is
 * mask 1 and index 31 is the top bit.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterLineIsConfigured : DwordParam
    {
        public TransmitterLineIsConfigured() : base(87)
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
