/*
 * Per-output dword whose index is chosen from number within the single block 160–167; its value
 * starts at 0 and the group is DevicesWithZone.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWirelessOutputDuration : DwordParam, IBlockedIndexesParam
    {
        /// <summary>
        /// Static field never assigned here, so it holds 0 and is not used by the constructor.
        /// </summary>
        public static uint Default;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 160, EndIndex = 167},
        };

        public CpxWirelessOutputDuration(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
