/*
 * Two dword parameters with base arguments 81 and 82, each exposing one boolean stored in bit 0
 * (mask 1) of Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterFirmwareCodeSettings : DwordParam
    {
        private const uint IsFirmwareCodeRequiredMask = 1;

        public TransmitterFirmwareCodeSettings() : base(81)
        {
        }

        public bool IsFirmwarePasswordRequired
        {
            get => (Value & IsFirmwareCodeRequiredMask) != 0;
            // Setting true ORs in 1, and setting false ANDs with ~1, so 7 becomes 6 and the higher
            // bits in the dword are preserved.
            set => Value = value ? (Value | IsFirmwareCodeRequiredMask) : (Value & ~IsFirmwareCodeRequiredMask);
        }
    }

    public class TransmitterMonitoringCodeSettings : DwordParam
    {
        private const uint IsMonitoringDataEncryptedMask = 1;

        public TransmitterMonitoringCodeSettings() : base(82)
        {
        }

        public bool IsMonitoringDataEncrypted
        {
            get => (Value & IsMonitoringDataEncryptedMask) != 0;
            set => Value = value ? (Value | IsMonitoringDataEncryptedMask) : (Value & ~IsMonitoringDataEncryptedMask);
        }
    }
}
