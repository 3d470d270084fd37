/*
 * Byte parameter indexed by device number within a single range, 0x8B to 0x92, which directly
 * follows the one-slot output range at 0x8A. Value starts at 0, and the group is DevicesWithZone.
 */
using System;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWirelessOutputType : ByteParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock { StartIndex = 0x8B, EndIndex = 0x92 }
        };

        public CpxWirelessOutputType(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
