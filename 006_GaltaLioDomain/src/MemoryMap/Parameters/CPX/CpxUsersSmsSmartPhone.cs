/*
 * Byte parameter at index 0x3c holding two flags in bits 0 and 1. Each setter ORs or clears its
 * own bit, so the other bit and the upper six bits are kept. The constructor zeroes Value, which
 * starts both flags false.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxUsersSmsSmartPhone : ByteParam
    {
        private const byte CoopEnabledMask = 0x01;
        private const byte ClipEnabledMask = 0x02;

        public bool CoopEnabled
        {
            get => (Value & CoopEnabledMask) != 0;
            // Byte operands promote to int in | and &, so each result is cast back to byte.
            // Example: Value 0x02 set true gives 0x03.
            set => Value = value ? (byte)(Value | CoopEnabledMask) : (byte)(Value & ~CoopEnabledMask);
        }
        public bool ClipEnabled
        {
            get => (Value & ClipEnabledMask) != 0;
            set => Value = value ? (byte)(Value | ClipEnabledMask) : (byte)(Value & ~ClipEnabledMask);
        }

        //---------------------------------------------------------------------

        public CpxUsersSmsSmartPhone()
            : base(0x3c)
        {
            Value = 0;
        }
    }
}
