/*
 * Two dword parameters at 51 and 52. The SMS test period starts at DefaultValue 8640000 and
 * publishes MinValue 100 and MaxValue 864000000, which nothing here enforces on Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterTimeOfOutputActivation : DwordParam
    {
        public TransmitterTimeOfOutputActivation() : base(51)
        {
        }
    }

    public class TransmitterSmsTestMessagePeriod : DwordParam
    {
        public static readonly uint DefaultValue = 8640000;
        public static readonly uint MaxValue = 864000000;
        public static readonly uint MinValue = 100;

        public TransmitterSmsTestMessagePeriod() : base(52)
        {
            Value = DefaultValue;
        }
    }
}
