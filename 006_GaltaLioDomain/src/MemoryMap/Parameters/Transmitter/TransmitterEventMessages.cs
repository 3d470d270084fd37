/*
 * A string pool parameter for the EventMessage slot. The caller passes the byte length, and the
 * base class handles the text.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventMessages : DtaParamInPoolStrData
    {
        public TransmitterEventMessages(int length)
            : base((int) TransmitterDtaParams.EventMessage, length)
        {
        }
    }
}
