/*
 * Byte parameter whose index is resolved from a device number across four index ranges, one per
 * device kind.
 */
using System;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputResponseType : ByteParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            //INP-1.x
            new MemoryBlock { StartIndex = 0x00, EndIndex = 0x06 },
            //INP-4.x
            new MemoryBlock { StartIndex = 0x18, EndIndex = 0x20 },
            //SIG-1.x
            new MemoryBlock { StartIndex = 0x5A, EndIndex = 0x69 },
            //Radio.x
            new MemoryBlock { StartIndex = 0x93, EndIndex = 0xB2 },
        };         

        /// <summary>
        /// The base receives -1, and then Index is taken from GetIndexInMemoryBlock with this
        /// instance, the block list and the number. Value starts at 0, and the group is
        /// DevicesWithZone.
        /// </summary>
        public CpxInputResponseType(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
