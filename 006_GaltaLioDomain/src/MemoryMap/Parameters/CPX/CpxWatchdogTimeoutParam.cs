/*
 * Dword whose index is chosen from number over blocks 13–14, 168 and 262; its value is cleared to
 * 0 on construction, and no group is assigned.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWatchdogTimeoutParam : DwordParam, IBlockedIndexesParam
    {
        /// <summary>
        /// Instance field never assigned here, so it stays 0; the constructor does not read it.
        /// </summary>
        public uint Default;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 13, EndIndex = 14},
            new MemoryBlock {StartIndex = 168, EndIndex = 168},
            new MemoryBlock {StartIndex = 262, EndIndex = 262}
        };

        public CpxWatchdogTimeoutParam(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
