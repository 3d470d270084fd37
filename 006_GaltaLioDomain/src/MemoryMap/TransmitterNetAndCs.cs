/*
 * Two dword flag parameters with base arguments 90 and 91. Each flag property tests its mask
 * against Value and writes by OR-ing or AND-NOT-ing that mask, leaving every other bit unchanged.
 * The constructors switch their flags on, so a new first instance has bits 2 to 5 set and a new
 * second instance has bit 2 set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSendWithEveryTestModifiers1 : DwordParam
    {
        private const uint SignalQualityMask = 1U << 2;
        private const uint ConnectionStatusMask = 1U << 3;
        private const uint BatteryVoltageMask = 1U << 4;
        private const uint PowerSupplyVoltageMask = 1U << 5;

        public TransmitterSendWithEveryTestModifiers1() : base(90)
        {
            // Turning on all four flags ORs masks 4, 8, 16 and 32, together 60, into whatever
            // Value the base constructor left.
            IsBatteryVoltage = true;
            IsConnectionStatus = true;
            IsPowerSupplyVoltage = true;
            IsSignalQuality = true;
        }

        public bool IsSignalQuality
        {
            get => (Value & SignalQualityMask) != 0;
            set => Value = value ? (Value | SignalQualityMask) : (Value & ~SignalQualityMask);
        }

        public bool IsConnectionStatus
        {
            get => (Value & ConnectionStatusMask) != 0;
            set => Value = value ? (Value | ConnectionStatusMask) : (Value & ~ConnectionStatusMask);
        }

        public bool IsBatteryVoltage
        {
            get => (Value & BatteryVoltageMask) != 0;
            // Bit 4 is mask 16.
            set => Value = value ? (Value | BatteryVoltageMask) : (Value & ~BatteryVoltageMask);
        }

        public bool IsPowerSupplyVoltage
        {
            get => (Value & PowerSupplyVoltageMask) != 0;
            set => Value = value ? (Value | PowerSupplyVoltageMask) : (Value & ~PowerSupplyVoltageMask);
        }
    }

    public class TransmitterSendWithEveryTestModifiers2 : DwordParam
    {
        private const uint ConnectionModeMask = 1U << 2;

        public TransmitterSendWithEveryTestModifiers2() : base(91)
        {
            // Bit 2 here is mask 4, in a separate dword from the bit-2 flag of the first class.
            IsConnectionMode = true;
        }

        public bool IsConnectionMode
        {
            get => (Value & ConnectionModeMask) != 0;
            set => Value = value ? (Value | ConnectionModeMask) : (Value & ~ConnectionModeMask);
        }
    }
}
