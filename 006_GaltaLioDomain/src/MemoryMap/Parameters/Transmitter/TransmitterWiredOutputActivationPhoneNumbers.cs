/*
 * A string pool parameter for the WiredOutputActivationPhoneNumbers slot. The caller passes the
 * byte length, and the base class handles the text.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterWiredOutputActivationPhoneNumbers : DtaParamInPoolStrData
    {
        public TransmitterWiredOutputActivationPhoneNumbers(int length)
            : base((int) TransmitterDtaParams.WiredOutputActivationPhoneNumbers, length)
        {
        }
    }
}
