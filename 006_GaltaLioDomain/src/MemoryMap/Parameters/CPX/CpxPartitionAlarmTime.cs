/*
 * Per-partition dword whose index is chosen from number over blocks 59–60 and 256–261; it starts
 * at 30 and no group is assigned here.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionAlarmTime : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 59, EndIndex = 60},
            new MemoryBlock {StartIndex = 256, EndIndex = 261}
        };

        public CpxPartitionAlarmTime(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 30;
        }
    }
}
