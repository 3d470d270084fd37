/*
 * Str32Param whose Index comes from MemoryBlock.GetIndexInMemoryBlock over two blocks, 5–36 and
 * 169–200, for the caller's number. Value starts empty and, unlike CpxInputName, no Group is
 * assigned.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsMessage : Str32Param, IBlockedIndexesParam
    {
        #region Properties

        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 5, EndIndex = 36}, new MemoryBlock {StartIndex = 169, EndIndex = 200}};

        #endregion

        #region Constructors

        public CpxSmsMessage(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = "";
        }

        #endregion
    }
}
