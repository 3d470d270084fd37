/*
 * String parameter whose index is one of two single-slot blocks, 6 and 8, chosen from number;
 * these slots interleave with CpxSmsForwardRecipient's 5 and 7, and no value is set.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsForwardSender : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 6, EndIndex = 6},
            new MemoryBlock {StartIndex = 8, EndIndex = 8},
        };

        public CpxSmsForwardSender(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
