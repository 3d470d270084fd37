/*
 * Per-input dword whose index GetIndexInMemoryBlock picks from number across four blocks, 35–41,
 * 62–70, 118–133 and 179–210; it is placed in the DevicesWithZone group.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputDelay : DwordParam, IBlockedIndexesParam
    {
        /// <summary>
        /// Mutable static shared by every instance; the constructor does not copy it into Value.
        /// </summary>
        public static uint Default = 2000;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 35, EndIndex = 41},
            new MemoryBlock {StartIndex = 62, EndIndex = 70},
            new MemoryBlock {StartIndex = 118, EndIndex = 133},
            new MemoryBlock {StartIndex = 179, EndIndex = 210}
        };

        public CpxInputDelay(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
