/*
 * Byte parameter indexed by number across two ranges. Unlike the input and output parameters, its
 * constructor leaves Value unset and assigns the group Users.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxRemoteControllerUserNumber : ByteParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            //NTP-1.x
            new MemoryBlock { StartIndex = 0x33, EndIndex = 0x3B },
            //Radio.x
            new MemoryBlock { StartIndex = 0x43, EndIndex = 0x59 },
        };         

        public CpxRemoteControllerUserNumber(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Group = ParamGroup.Users;
        }
    }
}
