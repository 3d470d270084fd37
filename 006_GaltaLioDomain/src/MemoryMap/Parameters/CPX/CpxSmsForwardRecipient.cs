/*
 * String parameter whose index is one of two single-slot blocks, 5 and 7, chosen from number;
 * these slots interleave with CpxSmsForwardSender's 6 and 8, and no initial value is set here.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsForwardRecipient : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 5, EndIndex = 5},
            new MemoryBlock {StartIndex = 7, EndIndex = 7},
        };

        public CpxSmsForwardRecipient(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
