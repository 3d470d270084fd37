/*
 * Pooled integer-data parameter at index 4 whose length is supplied by the caller.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams
{
    public class TransmitterOutputsReactionTime : DtaParamInPoolIntData
    {
        public TransmitterOutputsReactionTime(int length)
            : base(4, length)
        {
        }
    }
}
