/*
 * Numbered Str16Param: the base receives -1, then Index is found by the block lookup over indices
 * 24 to 26.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfilePrimaryServerPhoneNumber : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 24, EndIndex = 26}
        };

        public TransmitterProfilePrimaryServerPhoneNumber(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
