/*
 * Six parameters at base arguments 28 to 33. Four are dword values; the last two reuse
 * TransmitterDtmfPhoneNumberOptions and differ only in the argument 32 or 33 they pass on.
 */
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterReportWhenIntervalsBetweenDialledDigits : DwordParam
    {
        public TransmitterReportWhenIntervalsBetweenDialledDigits() : base(28)
        {
        }
    }

    public class TransmitterReportOffHookTimeLongerThan : DwordParam
    {
        public TransmitterReportOffHookTimeLongerThan() : base(29)
        {
        }
    }

    public class TransmitterFirstHandshakeDelay : DwordParam
    {
        /// <summary>
        /// Static with a private setter: it reads 0 until an instance is constructed, and each
        /// construction writes 50 again; Value itself is left unassigned.
        /// </summary>
        public static uint DefaultValue { get; private set; }

        public TransmitterFirstHandshakeDelay() : base(30)
        {
            DefaultValue = 50;
        }
    }

    public class TransmitterSecondHandshakeDelay : DwordParam
    {
        public static uint DefaultValue { get; private set; }

        /// <summary>
        /// Follows the same pattern as the first delay but uses its own static field, so the two
        /// defaults are independent.
        /// </summary>
        public TransmitterSecondHandshakeDelay() : base(31)
        {
            DefaultValue = 50;
        }
    }

    public class TransmitterFirstDtmfPhoneNumberOptions : TransmitterDtmfPhoneNumberOptions
    {
        public TransmitterFirstDtmfPhoneNumberOptions() : base(32)
        {
        }
    }

    public class TransmitterSecondDtmfPhoneNumberOptions : TransmitterDtmfPhoneNumberOptions
    {
        public TransmitterSecondDtmfPhoneNumberOptions() : base(33)
        {
        }
    }
}
