/*
 * Byte parameter indexed by device number across two ranges. The second range starts and ends at
 * 0x8A, so it holds one slot. The constructor sets Value to 0 and the group to DevicesWithZone.
 */
using System;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxOutputType : ByteParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock { StartIndex = 0x15, EndIndex = 0x17 },
            new MemoryBlock { StartIndex = 0x8A, EndIndex = 0x8A }
        };

        public CpxOutputType(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
