/*
 * Packs a weekly schedule entry into the 32-bit Value. The top byte holds an enable flag and seven
 * day flags, and the lower three bytes hold hours, minutes and seconds as two-digit BCD. Each flag
 * property tests or changes only its own mask, while Time rewrites only the lower three bytes.
 */
using System;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public abstract class DataParam : DwordParam
    {
        /// <summary>
        /// Covers bits 24 to 31, which are the enable bit and all seven day bits.
        /// </summary>
        private const UInt32 EnableAllMask = 0b_1111_1111_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableMask = 0b_1000_0000_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInSundayMask = 0b_0100_0000_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInSaturdayMask = 0b_0010_0000_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInFirdayMask = 0b_0001_0000_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInThursdayMask = 0b_0000_1000_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInWensdayMask = 0b_0000_0100_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInTuesdayMask = 0b_0000_0010_0000_0000_0000_0000_0000_0000;
        private const UInt32 EnableInMondayMask = 0b_0000_0001_0000_0000_0000_0000_0000_0000;
        private const UInt32 HoursMask = 0b_0000_0000_1111_1111_0000_0000_0000_0000;
        private const UInt32 MinutesMask = 0b_0000_0000_0000_0000_1111_1111_0000_0000;
        private const UInt32 SecondsMask = 0b_0000_0000_0000_0000_0000_0000_1111_1111;

        public bool IsEnableAll
        {
            // True when any of the eight top bits is set. Setting true sets all eight, and setting
            // false clears all eight.
            get { return (Value & EnableAllMask) != 0; }
            set { Value = value ? Value | EnableAllMask : Value & ~EnableAllMask; }
        }

        public bool IsEnable
        {
            get { return (Value & EnableMask) != 0; }
            // Each flag clears with the complement of its mask. Here it clears bit 31.
            set { Value = value ? Value | EnableMask : Value & ~EnableMask; }
        }

        public bool IsEnableInSunday
        {
            get { return (Value & EnableInSundayMask) != 0; }
            set { Value = value ? Value | EnableInSundayMask : Value & ~EnableInSundayMask; }
        }

        public bool IsEnableInSaturday
        {
            get { return (Value & EnableInSaturdayMask) != 0; }
            set { Value = value ? Value | EnableInSaturdayMask : Value & ~EnableInSaturdayMask; }
        }

        public bool IsEnableInFriday
        {
            get { return (Value & EnableInFirdayMask) != 0; }
            set { Value = value ? Value | EnableInFirdayMask : Value & ~EnableInFirdayMask; }
        }

        public bool IsEnableInThursday
        {
            get { return (Value & EnableInThursdayMask) != 0; }
            set { Value = value ? Value | EnableInThursdayMask : Value & ~EnableInThursdayMask; }
        }

        public bool IsEnableInWensday
        {
            get { return (Value & EnableInWensdayMask) != 0; }
            set { Value = value ? Value | EnableInWensdayMask : Value & ~EnableInWensdayMask; }
        }

        public bool IsEnableInTuesday
        {
            get { return (Value & EnableInTuesdayMask) != 0; }
            set { Value = value ? Value | EnableInTuesdayMask : Value & ~EnableInTuesdayMask; }
        }

        public bool IsEnableInMonday
        {
            get { return (Value & EnableInMondayMask) != 0; }
            set { Value = value ? Value | EnableInMondayMask : Value & ~EnableInMondayMask; }
        }

        public TimeSpan Time
        {
            get
            {
                // Each field is one BCD byte. Example: Value 0x80123456 gives 12:34:56, and the
                // enable bit stays set.
                var valueHours = FromBCD((Value & HoursMask) >> 16);
                var valueMinutes = FromBCD((Value & MinutesMask) >> 8);
                var valueSeconds = FromBCD(Value & SecondsMask);
                return new TimeSpan(valueHours, valueMinutes, valueSeconds);
            }
            set
            {
                var valueHours = ToBCD(value.Hours);
                var valueMinutes = ToBCD(value.Minutes);
                var valueSeconds = ToBCD(value.Seconds);
                // Keeps the top flag byte and replaces the rest. Days and fractions of the
                // TimeSpan are dropped, because only Hours, Minutes and Seconds are read.
                Value = (Value & EnableAllMask) | (valueHours << 16) | (valueMinutes << 8) | valueSeconds;
            }
        }

        protected DataParam(int index) : base(index)
        {
        }

        private int FromBCD(UInt32 bcdValue)
        {
            // The low nibble is the units and the next nibble the tens: 0x59 gives 9 + 10 × 5 =
            // 59. A nibble above 9 still adds its value, so 0x1A gives 20.
            return (int)((bcdValue & 0b_1111) + 10 * (bcdValue >> 4 & 0b_1111));
        }

        private UInt32 ToBCD(int value)
        {
            // Inverse of FromBCD for 0 to 99: 45 gives 5 + (4 << 4) = 0x45. Time passes only 0 to
            // 59 here, so the tens fit in one nibble.
            return (UInt32)value % 10 + (((UInt32)value / 10) << 4);
        }
    }
}
