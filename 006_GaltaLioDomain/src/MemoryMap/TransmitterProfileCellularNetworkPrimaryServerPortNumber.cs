/*
 * A Str8Param whose index comes from the single block 16..18. Numbers 0 to 2 map to 16 to 18, and
 * a larger number gives -1 and an error log.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfileCellularNetworkPrimaryServerPortNumber : Str8Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock { StartIndex = 16, EndIndex = 18 }
        };

        public TransmitterProfileCellularNetworkPrimaryServerPortNumber(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
