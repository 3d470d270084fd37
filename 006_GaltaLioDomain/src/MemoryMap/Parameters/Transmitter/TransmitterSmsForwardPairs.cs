/*
 * A pairs pool parameter for the SmsForwardMessages slot. The caller passes the length, and the
 * base class does the encoding.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmsForwardPairs : DtaParamInPoolPairsData
    {
        public TransmitterSmsForwardPairs(int length)
            : base((int) TransmitterDtaParams.SmsForwardMessages, length)
        {
        }
    }
}
