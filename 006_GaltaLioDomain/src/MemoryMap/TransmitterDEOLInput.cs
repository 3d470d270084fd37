/*
 * Dword at base argument 58 holding one flag per index; Get and Set turn index n into mask 1U <<
 * n, so index 3 uses mask 8.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDEOLInput : DwordParam
    {
        public TransmitterDEOLInput() : base(58)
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
