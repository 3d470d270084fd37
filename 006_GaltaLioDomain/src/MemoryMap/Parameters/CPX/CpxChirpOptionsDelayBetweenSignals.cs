/*
 * Data parameter at fixed index 90; the constructor assigns no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxChirpOptionsDelayBetweenSignals : DataParam
    {
        public CpxChirpOptionsDelayBetweenSignals() : base(90)
        {
        }
    }
}
