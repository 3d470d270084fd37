/*
 * Stores four byte values in one dword, with byte key held in bits key*8 to key*8+7; the index
 * comes from number over blocks 71–79 and 95–117, and the group is Users.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxRemoteControllerButtons : DwordParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 71, EndIndex = 79},
            new MemoryBlock {StartIndex = 95, EndIndex = 117}
        };

        public static int MaxButtons = 4;

        public CpxRemoteControllerButtons(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(MemoryBlocks, number);
            Group = ParamGroup.Users;
        }

        public byte GetValue(int key)
        {
            // Keys outside 0 to 3 read as 0; key 2 on 0x00AB0000 returns 0xAB.
            if (key < 0 || key > 3)
            {
                return 0;
            }

            return (byte) (Value >> (key * 8) & 0xFF);
        }

        public void SetValue(int key, byte value)
        {
            // An out-of-range key gives a mask and v of 0, leaving Value unchanged; SetValue(1,
            // 0xAA) on 0x11223344 gives 0x1122AA44.
            uint mask = (uint) (key >= 0 && key <= 3 ? 0xFF << (key * 8) : 0);
            uint v = (uint) (key >= 0 && key <= 3 ? value << (key * 8) : 0);
            Value = ( Value & ~mask | v );
        }
    }
}
