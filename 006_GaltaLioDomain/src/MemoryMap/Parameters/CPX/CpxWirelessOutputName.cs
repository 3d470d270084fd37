/*
 * Str32Param that resolves its Index from the single block 85–92 for the caller's number and is
 * placed in ParamGroup.DevicesWithZone. Unlike CpxInputName and CpxOutputName, it sets no initial
 * Value.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWirelessOutputName : Str32Param, IBlockedIndexesParam
    {
        #region Properties

        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 85, EndIndex = 92}};

        #endregion

        #region Constructors

        public CpxWirelessOutputName(int number) : base(-1)
        {
            this.Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
            this.Group = ParamGroup.DevicesWithZone;
        }

        #endregion
    }
}
