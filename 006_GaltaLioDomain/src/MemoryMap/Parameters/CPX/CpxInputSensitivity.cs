/*
 * Per-input dword whose index is chosen from number across block 28–34 and the one-slot block 283;
 * it starts at 40 and is placed in the DevicesWithZone group.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputSensitivity : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 28, EndIndex = 34},
            new MemoryBlock {StartIndex = 283, EndIndex = 283}
        };

        public CpxInputSensitivity(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 40;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
