/*
 * Two numbered Str16Param parameters whose Index is looked up in blocks 27 to 29 and 30 to 32,
 * which are adjacent three-index ranges.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfilePrimaryServerDns1 : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 27, EndIndex = 29}
        };

        /// <summary>
        /// The base receives -1, and Index holds the looked-up position only once the block lookup
        /// below has completed.
        /// </summary>
        public TransmitterProfilePrimaryServerDns1(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }

    public class TransmitterProfilePrimaryServerDns2 : Str16Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 30, EndIndex = 32}
        };

        public TransmitterProfilePrimaryServerDns2(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
