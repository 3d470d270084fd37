/*
 * Per-output dword whose index is chosen from number within block 152–159; its value starts at 0,
 * the group is DevicesWithZone, and its bits mark partition membership.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWirelessOutputOptions : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 152, EndIndex = 159},
        };

        public CpxWirelessOutputOptions(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }

        /// <summary>
        /// The shift count wraps modulo 32, so number 32 tests bit 0.
        /// </summary>
        public bool GetPartition(int number) => (Value & (1 << number)) != 0;

        public void SetPartition(int number, bool value)
        {
            // Widened to long and cast back, so only bit number changes; SetPartition(3, true) on
            // 1 gives 9.
            Value = (uint) (value ? Value | (1 << number) : Value & ~(1 << number));
        }
    }
}
