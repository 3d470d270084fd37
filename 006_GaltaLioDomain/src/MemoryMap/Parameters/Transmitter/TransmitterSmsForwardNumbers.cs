/*
 * A string pool parameter for the SmsForwardNumbers slot. The caller passes the byte length.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmsForwardNumbers : DtaParamInPoolStrData
    {
        public TransmitterSmsForwardNumbers(int length)
            : base((int) TransmitterDtaParams.SmsForwardNumbers, length)
        {
        }
    }
}
