/*
 * Byte parameter that packs an input mode and a permanent-interlocking flag into one byte. Its
 * index is resolved from a device number across four index ranges by
 * MemoryBlock.GetIndexInMemoryBlock, after the base receives -1.
 */
using System;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputMode:ByteParam, IBlockedIndexesParam
    {
        public MemoryBlock[] MemoryBlocks => new[]
        {
            //INP-1.x
            new MemoryBlock { StartIndex = 0x7, EndIndex = 0xD },
            //INP-4.x
            new MemoryBlock { StartIndex = 0x21, EndIndex = 0x29 },
            //SIG-1.x
            new MemoryBlock { StartIndex = 0x6A, EndIndex = 0x79 },
            //Radio.x
            new MemoryBlock { StartIndex = 0xB3, EndIndex = 0xDC },
        }; 
        
        /// <summary>
        /// The low seven bits hold the mode and the top bit holds the flag, so each setter must
        /// keep the other part intact.
        /// </summary>
        private const byte ModeMask = 0x07F;
        private const byte InterlockingPermanentMask = 0x80;
        /// <summary>
        /// Never assigned, so it holds the default byte value 0.
        /// </summary>
        public static readonly byte WrongInputMode;

        public InputMode Mode
        {
            get => (InputMode)(Value & ModeMask);
            // Enum bits above 0x7F are dropped, and the flag bit is kept. Example: Value 0x85 with
            // mode 3 gives (3 & 0x7F) | (0x85 & ~0x7F) = 0x03 | 0x80 = 0x83.
            set => Value = (byte) (((byte) value & ModeMask) | (Value & ~ModeMask));
        }

        public bool IsInterlockingPermanent
        {
            get => (Value & InterlockingPermanentMask) != 0;
            // Byte operands promote to int, so the cast back to byte is required.
            set => Value = (byte) (value ? Value | InterlockingPermanentMask : Value & ~InterlockingPermanentMask);
        }

        public CpxInputMode(int number)
            : base(-1)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
