/*
 * Five numbered Str32Param parameters, each implementing IBlockedIndexesParam with one memory
 * block of three indices: 17 to 19, 20 to 22, 23 to 25, 26 to 28 and 29 to 31, which are adjacent
 * and do not overlap. Each constructor passes -1 to the base, then replaces Index with the result
 * of MemoryBlock.GetIndexInMemoryBlock for the given number, so the lookup runs against that
 * class's own block.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterProfilePrimaryUserNameApn : Str32Param, IBlockedIndexesParam
    {
        /// <summary>
        /// An expression-bodied property, so every read allocates a fresh array and block; a caller
        /// that changes the result does not affect later reads.
        /// </summary>
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 17, EndIndex = 19}
        };

        public TransmitterProfilePrimaryUserNameApn(int number) : base(-1)
        {
            // Passes this instance together with its blocks; the constructor's number is the only
            // input that varies between instances.
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }

    public class TransmitterProfilePrimaryUserIdApn : Str32Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 20, EndIndex = 22}
        };

        public TransmitterProfilePrimaryUserIdApn(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }

    public class TransmitterProfilePrimaryUserPasswordApn : Str32Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 23, EndIndex = 25}
        };

        public TransmitterProfilePrimaryUserPasswordApn(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }

    public class TransmitterProfileCellularNetworkPrimaryServerAddress : Str32Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 26, EndIndex = 28}
        };

        public TransmitterProfileCellularNetworkPrimaryServerAddress(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }

    public class TransmitterProfileCellularNetworkBackupServerAddress : Str32Param, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            new MemoryBlock {StartIndex = 29, EndIndex = 31}
        };

        public TransmitterProfileCellularNetworkBackupServerAddress(int number) : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
        }
    }
}
