/*
 * Data parameter at fixed index 89; the constructor assigns no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxChirpOptionsSignalDuration : DataParam
    {
        public CpxChirpOptionsSignalDuration() : base(89)
        {
        }
    }
}
