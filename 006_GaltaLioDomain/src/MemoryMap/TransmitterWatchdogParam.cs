/*
 * Two numbered watchdog parameters, a timeout dword and an options parameter derived from
 * WatchdogOptionsParam. Each resolves Index from four single-index memory blocks and then zeroes
 * Value. The timeout blocks are 10, 11, 70 and 11, and the options override uses 12, 13, 71 and
 * 13.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterWatchdogTimeoutParam : DwordParam, IBlockedIndexesParam
    {
        public uint Default;

        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 10, EndIndex = 10},
            new MemoryBlock {StartIndex = 11, EndIndex = 11},
            new MemoryBlock {StartIndex = 70, EndIndex = 70},
            new MemoryBlock {StartIndex = 11, EndIndex = 11}
        };

        public TransmitterWatchdogTimeoutParam(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            // Value is zeroed after Index is set, overriding whatever the base constructor stored.
            Value = 0;
        }
    }

    public class TransmitterWatchdogOptionsParam : WatchdogOptionsParam
    {
        public override MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 12, EndIndex = 12},
            new MemoryBlock {StartIndex = 13, EndIndex = 13},
            new MemoryBlock {StartIndex = 71, EndIndex = 71},
            new MemoryBlock {StartIndex = 13, EndIndex = 13}
        };

        public TransmitterWatchdogOptionsParam(int number) : base(-1)
        {
            // MemoryBlocks is overridden, so this call uses the block list above rather than the
            // base list.
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
