/*
 * Per-partition data parameter whose index is chosen from number over blocks 93–94 and 277–282;
 * its value is cleared to 0 on construction.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionAutoDisarmingTimer : DataParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 93, EndIndex = 94},
            new MemoryBlock {StartIndex = 277, EndIndex = 282}
        };

        public CpxPartitionAutoDisarmingTimer(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
