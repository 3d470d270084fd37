/*
 * An integer-array pool parameter for the WiredInput3AInterlockingPeriod slot, whose length is
 * supplied by the caller.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterWiredInputInterlockingPeriod : DtaParamInPoolIntData
    {
        public TransmitterWiredInputInterlockingPeriod(int length)
            : base((int) TransmitterDtaParams.WiredInput3AInterlockingPeriod, length)
        {
        }
    }
}
