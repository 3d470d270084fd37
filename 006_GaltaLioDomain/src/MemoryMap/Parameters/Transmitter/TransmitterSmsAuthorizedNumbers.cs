/*
 * A string pool parameter for the SmsAuthorizedNumbers slot, together with a shared
 * DoNotAcceptValue constant string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmsAuthorizedNumbers : DtaParamInPoolStrData
    {
        public static readonly string DoNotAcceptValue = "A";

        public TransmitterSmsAuthorizedNumbers(int length)
            : base((int) TransmitterDtaParams.SmsAuthorizedNumbers, length)
        {
        }
    }
}
