/*
 * Exposes memory blocks as an array. The property has no setter, but the array's elements remain
 * writable.
 */
namespace GaltaLio.Domain.MemoryMap.Params
{
    public interface IBlockedIndexesParam
    {
        MemoryBlock[] MemoryBlocks { get; }
    }
}
