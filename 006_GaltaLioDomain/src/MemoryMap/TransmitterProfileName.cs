/*
 * Two Str32Param parameters: a fixed one at base argument 32, and a numbered one whose Index comes
 * from its single memory block 33 to 35.
 */
using System;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDefaultProfileName : Str32Param
    {
        public TransmitterDefaultProfileName() : base(32)
        {
        }
    }

    public class TransmitterProfileName : Str32Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 33, EndIndex = 35}
        };

        /// <summary>
        /// The base receives -1, and Index is replaced with the result of the block lookup for
        /// number.
        /// </summary>
        public TransmitterProfileName(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
