/*
 * Numbered string parameter that takes its index from number within the single block 9 to 13,
 * through GetIndexInMemoryBlock, replacing the index passed to the base.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxAuthorizedSmsPhoneNumbers : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 9, EndIndex = 13}
        };

        public CpxAuthorizedSmsPhoneNumbers(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
