/*
 * Per-output dword whose index is chosen from number across block 52–54 and the one-slot block
 * 285; its value is cleared to 0 and it is grouped with DevicesWithZone.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxOutputDuration : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 52, EndIndex = 54},
            new MemoryBlock {StartIndex = 285, EndIndex = 285}
        };

        public CpxOutputDuration(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
