/*
 * Str32Param whose Index is resolved by MemoryBlock.GetIndexInMemoryBlock from blocks 38–40 and
 * 52–52, the second block having the same start and end. It starts with an empty Value and is
 * placed in ParamGroup.DevicesWithZone.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxOutputName : Str32Param, IBlockedIndexesParam
    {
        #region Properties

        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 38, EndIndex = 40}, new MemoryBlock {StartIndex = 52, EndIndex = 52}};

        #endregion

        #region Constructors

        public CpxOutputName(int number) : base(-1)
        {
            this.Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
            this.Value = "";
            this.Group = ParamGroup.DevicesWithZone;
        }

        #endregion
    }
}
