/*
 * Dword parameter at fixed index 151, the same one CpxTimeToDetectLossOfWirelessDetectors uses; no
 * value is set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxTimeToDetectLossOfWirelessDevice : DwordParam
    {
        public CpxTimeToDetectLossOfWirelessDevice() : base(151)
        {
        }
    }
}
