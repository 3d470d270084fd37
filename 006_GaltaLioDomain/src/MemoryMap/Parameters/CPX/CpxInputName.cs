/*
 * Str32Param whose Index is resolved by MemoryBlock.GetIndexInMemoryBlock from two blocks, 53–84
 * and 134–165, for the caller's number. It starts with an empty Value and is placed in
 * ParamGroup.DevicesWithZone.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputName : Str32Param, IBlockedIndexesParam
    {
        #region Properties

        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 53, EndIndex = 84}, new MemoryBlock {StartIndex = 134, EndIndex = 165}};

        #endregion

        #region Constructors

        public CpxInputName(int number) : base(-1)
        {
            this.Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
            this.Value = "";
            this.Group = ParamGroup.DevicesWithZone;
        }

        #endregion
    }
}
