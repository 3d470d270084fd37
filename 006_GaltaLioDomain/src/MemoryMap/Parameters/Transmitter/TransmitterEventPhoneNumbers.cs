/*
 * A string pool parameter for the EventPhone slot. The caller passes the byte length, and the base
 * class handles the text.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventPhoneNumbers : DtaParamInPoolStrData
    {
        public TransmitterEventPhoneNumbers(int length)
            : base((int) TransmitterDtaParams.EventPhone, length)
        {
        }
    }
}
