/*
 * Two dword parameters with base arguments 26 and 27. The first packs three independent flags into
 * Value at bits 0, 4 and 5. Each flag is read by masking, and written by setting or clearing only
 * its own bit.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmistterPhoneLineSettings : DwordParam
    {
        private const uint UseExternalPhoneLineMask = 1;
        private const uint DisconnectExternalPhoneLineMask = 1 << 4;
        private const uint NonVolatileEventsMask = 1 << 5;

        public TransmistterPhoneLineSettings() : base(26)
        {
        }

        public bool IsUseExternalPhoneLine
        {
            get => (Value & UseExternalPhoneLineMask) != 0;
            // Example: Value 17 (bits 0 and 4) set to false gives 17 & ~1 = 16, so the bit-4 flag
            // survives.
            set => Value = value ? (Value | UseExternalPhoneLineMask) : (Value & ~UseExternalPhoneLineMask);
        }

        public bool IsDisconnectExternalPhoneLine
        {
            get => (Value & DisconnectExternalPhoneLineMask) != 0;
            set => Value = value ? (Value | DisconnectExternalPhoneLineMask) : (Value & ~DisconnectExternalPhoneLineMask);
        }

        public bool EnableNonVolatileEvents
        {
            get => (Value & NonVolatileEventsMask) != 0;
            set => Value = value ? (Value | NonVolatileEventsMask) : (Value & ~NonVolatileEventsMask);
        }
    }

    /// <summary>
    /// Has no members of its own; only its base argument 27 sets it apart.
    /// </summary>
    public class TransmitterMinimalTimeOfExternalPhoneLineVoltageAbsence : DwordParam
    {
        public TransmitterMinimalTimeOfExternalPhoneLineVoltageAbsence() : base(27)
        {
        }
    }
}
