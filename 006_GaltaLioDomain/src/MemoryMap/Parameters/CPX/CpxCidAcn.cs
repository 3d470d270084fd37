/*
 * WordParam with no fixed number: the constructor passes -1 to the base, then sets Index from
 * MemoryBlock.GetIndexInMemoryBlock using the single block 4–11 and the caller's number.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCidAcn : WordParam, IBlockedIndexesParam
    {
        #region Properties

        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 4, EndIndex = 11}};

        #endregion
        #region Constructors

        public CpxCidAcn(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
        }

        #endregion
    }
}
