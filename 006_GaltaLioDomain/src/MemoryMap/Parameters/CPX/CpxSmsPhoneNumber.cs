/*
 * Numbered string parameter whose index GetIndexInMemoryBlock picks from number within the single
 * block 22 to 31; the constructor sets no initial value.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPhoneNumber : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 22, EndIndex = 31}
        };

        public CpxSmsPhoneNumber(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
