/*
 * Dword parameter at index 18 with four flag properties on bits 2 to 5. Each setter ORs its bit in
 * or clears it with AND-NOT, which leaves the other bits untouched. The constructor turns all four
 * on, so a base Value of 0 becomes 0x3C.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSendWithEveryEventModifiers : DwordParam
    {
        /// <summary>
        /// These masks are readonly instance fields rather than constants, but they are fixed once
        /// construction starts.
        /// </summary>
        readonly uint signalQualityMask = 0x00000004;
        readonly uint gsmStatusMask = 0x00000008;
        readonly uint batteryVoltageMask = 0x00000010;
        readonly uint powerSupplyVoltageMask = 0x00000020;

        public bool IsSignalQuality
        {
            get => (Value & signalQualityMask) != 0;
            set => Value = value ? Value | signalQualityMask : Value & ~signalQualityMask;
        }
        public bool IsGsmStatus
        {
            get => (Value & gsmStatusMask) != 0;
            set => Value = value ? Value | gsmStatusMask : Value & ~gsmStatusMask;
        }
        public bool IsBatteryVoltage
        {
            get => (Value & batteryVoltageMask) != 0;
            set => Value = value ? Value | batteryVoltageMask : Value & ~batteryVoltageMask;
        }
        public bool IsPowerSupplyVoltage
        {
            get => (Value & powerSupplyVoltageMask) != 0;
            set => Value = value ? Value | powerSupplyVoltageMask : Value & ~powerSupplyVoltageMask;
        }
        
        public CpxSendWithEveryEventModifiers()
            : base(18)
        {
            // Each call adds its bit to whatever Value the base assigned, without replacing it, so
            // any base bits survive.
            IsSignalQuality = true;
            IsGsmStatus = true;
            IsBatteryVoltage = true;
            IsPowerSupplyVoltage = true;
        }
    }
}
