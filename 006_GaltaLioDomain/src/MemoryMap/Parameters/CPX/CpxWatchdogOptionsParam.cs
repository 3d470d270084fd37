/*
 * Watchdog options bound to their own ranges 15–16, 169 and 263 by overriding MemoryBlocks; number
 * is passed unchanged to the WatchdogOptionsParam constructor, and this class adds no other logic.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWatchdogOptionsParam : WatchdogOptionsParam
    {

        public override MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 15, EndIndex = 16},
            new MemoryBlock {StartIndex = 169, EndIndex = 169},
            new MemoryBlock {StartIndex = 263, EndIndex = 263}
        };

        public CpxWatchdogOptionsParam(int number) : base(number)
        {
            
        }
    }
}
