/*
 * Byte parameter whose index depends on a device number rather than being fixed. The base receives
 * -1, and then the constructor replaces Index by calling MemoryBlock.GetIndexInMemoryBlock with
 * this instance, the four index ranges and the number. Value starts at 0, independent of the
 * static Default of 10. The group is DevicesWithZone.
 */
using System;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputInterlockingDisruptions : ByteParam, IBlockedIndexesParam
    {
        /// <summary>
        /// A fresh array is built on every read, so callers cannot change the ranges through it.
        /// </summary>
        public MemoryBlock[] MemoryBlocks => new[]
        {
            //INP-1.x
            new MemoryBlock { StartIndex = 0x0E, EndIndex = 0x14 },
            //INP-4.x
            new MemoryBlock { StartIndex = 0x2A, EndIndex = 0x32 },
            //SIG-1.x
            new MemoryBlock { StartIndex = 0x7A, EndIndex = 0x89 },
            //Radio.x
            new MemoryBlock { StartIndex = 0xDD, EndIndex = 0xFC },
        }; 
        
        public CpxInputInterlockingDisruptions(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }

        public static readonly byte Default = 10;
    }
}
