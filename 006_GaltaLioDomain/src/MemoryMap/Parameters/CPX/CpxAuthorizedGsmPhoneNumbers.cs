/*
 * Numbered string parameter with no fixed index: the constructor overwrites the index given to the
 * base with the one GetIndexInMemoryBlock derives for number from the single block 14 to 18.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxAuthorizedGsmPhoneNumbers : Str16Param, IBlockedIndexesParam
    {
        /// <summary>
        /// Expression-bodied, so every read builds a new array.
        /// </summary>
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 14, EndIndex = 18},
        };

        public CpxAuthorizedGsmPhoneNumbers(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
