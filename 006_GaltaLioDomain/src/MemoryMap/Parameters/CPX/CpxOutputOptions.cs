/*
 * Per-output dword holding a disabled flag in bit 31 and partition membership in lower bits; the
 * index comes from number over blocks 49–51 and 284, the value starts at 0 and the group is
 * DevicesWithZone.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxOutputOptions : DwordParam, IBlockedIndexesParam
    {
        private const uint DisabledMask = 0x80000000;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock { StartIndex = 49, EndIndex = 51 },
            new MemoryBlock { StartIndex = 284, EndIndex = 284 }
        };

        public bool IsDisabled
        {
            get => (Value & DisabledMask) == DisabledMask;
            set => Value = value ? Value | DisabledMask : Value & ~DisabledMask;
        }

        public CpxOutputOptions(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }

        /// <summary>
        /// The shift count wraps modulo 32, so number 31 reads the same bit as IsDisabled.
        /// </summary>
        public bool GetPartition(int number) => (Value & (1 << number)) != 0;

        public void SetPartition(int number, bool value)
        {
            // Widened to long and cast back, so only bit number changes; SetPartition(0, false) on
            // 3 gives 2.
            Value = (uint) (value ? Value | (1 << number) : Value & ~(1 << number));
        }
    }
}
