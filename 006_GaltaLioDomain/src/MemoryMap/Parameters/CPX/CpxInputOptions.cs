/*
 * Packs per-input settings into one dword: bits 27 to 31 are single flags, each with its own
 * property, and lower bits mark partition membership through GetPartition and SetPartition. Every
 * setter rebuilds Value from its current value, so only the targeted bit changes and the calls can
 * come in any order. The index comes from number across blocks 42–48, 80–88, 134–149 and 211–242.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInputOptions : DwordParam, IBlockedIndexesParam
    {
        /// <summary>
        /// Flag masks in declaration order: bits 27, 28, 30, 31 and 29.
        /// </summary>
        private const uint EnableMask = 0x08000000;
        private const uint ChimeMask = 0x10000000;
        private const uint IgnoreDuringArmingMask = 0x40000000;
        private const uint AlarmAfterTimeForExitMask = 0x80000000;
        private const uint InterlockingAfterTimeForExitMask = 0x20000000;

        public MemoryBlock[] MemoryBlocks => new MemoryBlock[]
        {
            new MemoryBlock {StartIndex = 42, EndIndex = 48},
            new MemoryBlock {StartIndex = 80, EndIndex = 88},
            new MemoryBlock {StartIndex = 134, EndIndex = 149},
            new MemoryBlock {StartIndex = 211, EndIndex = 242},
        };

        public bool IsDisabled
        {
            get => (Value & EnableMask) == EnableMask;
            // Sets or clears bit 27 alone; true on 0x00000005 gives 0x08000005.
            set => Value = value ? Value | EnableMask : Value & ~EnableMask;
        }

        public bool IsChime
        {
            get => (Value & ChimeMask) == ChimeMask;
            set => Value = value ? Value | ChimeMask : Value & ~ChimeMask;
        }

        public bool IsIgnoreDuringArming
        {
            get => (Value & IgnoreDuringArmingMask) == IgnoreDuringArmingMask;
            set => Value = value ? Value | IgnoreDuringArmingMask : Value & ~IgnoreDuringArmingMask;
        }

        public bool IsAlarmAfterTimeForExit
        {
            get => (Value & AlarmAfterTimeForExitMask) == AlarmAfterTimeForExitMask;
            set => Value = value ? Value | AlarmAfterTimeForExitMask : Value & ~AlarmAfterTimeForExitMask;
        }

        public bool IsInterlockingAfterTimeForExit
        {
            get => (Value & InterlockingAfterTimeForExitMask) == InterlockingAfterTimeForExitMask;
            set => Value = value
                ? Value | InterlockingAfterTimeForExitMask
                : Value & ~InterlockingAfterTimeForExitMask;
        }

        /// <summary>
        /// The shift count is taken modulo 32, so number 33 tests bit 1, and numbers 27 to 31 read
        /// the flag bits above.
        /// </summary>
        public bool GetPartition(int number) => (Value & (1 << number)) != 0;

        public void SetPartition(int number, bool value)
        {
            // The uint and int operands widen to long, and the cast keeps the low 32 bits;
            // SetPartition(2, true) on 0 gives 4.
            Value = (uint) (value ? Value | (1 << number) : Value & ~(1 << number));
        }

        public CpxInputOptions(int number) : base(HackedIndex)
        {
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Group = ParamGroup.DevicesWithZone;
        }
    }
}
