/*
 * An integer-array pool parameter for the WiredInput3AInterlockingViolations slot, sized by the
 * length the caller passes in.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterWiredInputInterlockingViolations : DtaParamInPoolIntData
    {
        public TransmitterWiredInputInterlockingViolations(int length)
            : base((int) TransmitterDtaParams.WiredInput3AInterlockingViolations, length)
        {
        }
    }
}
