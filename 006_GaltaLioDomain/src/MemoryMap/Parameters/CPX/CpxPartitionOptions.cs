/*
 * Per-partition dword of four independent flags: bit 31 for disabled, bit 2 for default, and bits
 * 0 and 1 for the not-sound-signalling flags of entry and exit time. Each setter changes only its
 * own bit of Value and keeps the rest. The index comes from number over blocks 57–58 and 250–255,
 * and the constructor clears every flag to 0.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionOptions : DwordParam, IBlockedIndexesParam
    {
        private const uint DisabledMask = 0x80000000;
        private const uint DefaultMask = 0x00000004;
        private const uint NotSoundSignalilingOfTimeForEntryMask = 0x00000001;
        private const uint NotSoundSignalilingOfTimeForExitMask = 0x00000002;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 57, EndIndex = 58},
            new MemoryBlock {StartIndex = 250, EndIndex = 255}
        };

        /// <summary>
        /// True when bit 31 is set; setting true on 0x00000003 gives 0x80000003.
        /// </summary>
        public bool IsDisable
        {
            get => (Value & DisabledMask) == DisabledMask;
            set => Value = value ? Value | DisabledMask : Value & ~DisabledMask;
        }

        public bool IsDefault
        {
            get => (Value & DefaultMask) == DefaultMask;
            set => Value = value ? Value | DefaultMask : Value & ~DefaultMask;
        }

        /// <summary>
        /// Bit 0; clearing it on 0x00000007 gives 0x00000006 and leaves the default and exit bits
        /// alone.
        /// </summary>
        public bool IsNotSoundSignalingOfTimeForEntry
        {
            get => (Value & NotSoundSignalilingOfTimeForEntryMask) == NotSoundSignalilingOfTimeForEntryMask;
            set => Value = value
                ? Value | NotSoundSignalilingOfTimeForEntryMask
                : Value & ~NotSoundSignalilingOfTimeForEntryMask;
        }

        /// <summary>
        /// Bit 1, independent of the entry bit below it.
        /// </summary>
        public bool IsNotSoundSignalingOfTimeForExit
        {
            get => (Value & NotSoundSignalilingOfTimeForExitMask) == NotSoundSignalilingOfTimeForExitMask;
            set => Value = value
                ? Value | NotSoundSignalilingOfTimeForExitMask
                : Value & ~NotSoundSignalilingOfTimeForExitMask;
        }

        public CpxPartitionOptions(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
