/*
 * A Str8Param whose index comes from the single block 19..21. Number 0, 1 or 2 gives 19, 20 or 21,
 * and a larger number gives -1 and an error log.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfileCellularNetworkBackupServerPortNumber : Str8Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock { StartIndex = 19, EndIndex = 21 }
        };

        public TransmitterProfileCellularNetworkBackupServerPortNumber(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
