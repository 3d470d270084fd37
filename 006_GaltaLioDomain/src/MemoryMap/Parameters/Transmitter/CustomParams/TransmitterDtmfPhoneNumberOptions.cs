/*
 * Abstract dword options parameter whose index is supplied by subclasses. Its flags sit on bits 1,
 * 2 and 3. The CRC and external-line flags are inverted, reading true when their bit is clear,
 * while SMS sending reads true when its bit is set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams
{
    public abstract class TransmitterDtmfPhoneNumberOptions : DwordParam
    {
        /// <summary>
        /// The masks are byte constants. `~` on one yields a negative int, and uint mixed with int
        /// widens to long, so each setter casts back to uint.
        /// </summary>
        public const byte CrcCheckingMask = 0x02;
        public const byte AllowSmsSendingMask = 0x04;
        public const byte TransmitDataWhenExternalPhoneLineIsAvaliableMask = 0x08;

        public bool IsCrcChecking
        {
            // The bit is inverted, so it reads true when clear. Example: Value 0x02 reads false,
            // and setting true computes 0x02 & ~0x02 = 0.
            get => (Value & CrcCheckingMask) == 0;
            set => Value = (uint) (value ? Value & ~CrcCheckingMask : Value | CrcCheckingMask);
        }

        public bool IsAllowSmsSending
        {
            get => (Value & AllowSmsSendingMask) != 0;
            set => Value = (uint) (value ? Value | AllowSmsSendingMask : Value & ~AllowSmsSendingMask);
        }

        public bool IsTransmitDataWhenExternalPhoneLineIsAvaliable
        {
            get => (Value & TransmitDataWhenExternalPhoneLineIsAvaliableMask) == 0;
            // The bit is inverted, so setting true clears bit 3 and setting false sets it.
            set => Value = (uint) (!value ? Value | TransmitDataWhenExternalPhoneLineIsAvaliableMask : Value & ~TransmitDataWhenExternalPhoneLineIsAvaliableMask);
        }

        public TransmitterDtmfPhoneNumberOptions(int index) : base(index)
        {
        }
    }
}
