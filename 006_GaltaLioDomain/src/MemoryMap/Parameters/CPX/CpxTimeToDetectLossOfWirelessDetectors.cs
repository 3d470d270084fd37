/*
 * Dword parameter at fixed index 151, starting at the literal 2160000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxTimeToDetectLossOfWirelessDetectors : DwordParam
    {
        public CpxTimeToDetectLossOfWirelessDetectors() : base(151)
        {
            Value = 2160000;
        }
    }
}
