/*
 * Per-partition data parameter whose index is chosen from number over blocks 91–92 and 271–276;
 * its value starts at 0 on construction.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionAutoArmimgTimer : DataParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 91, EndIndex = 92},
            new MemoryBlock {StartIndex = 271, EndIndex = 276}
        };

        public CpxPartitionAutoArmimgTimer(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
