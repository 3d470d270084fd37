/*
 * Per-partition dword whose index is chosen from number over blocks 55–56 and 244–249; its value
 * starts at 60 and no group is assigned here.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionTimeForExit : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 55, EndIndex = 56},
            new MemoryBlock {StartIndex = 244, EndIndex = 249}
        };

        public CpxPartitionTimeForExit(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 60;
        }
    }
}
