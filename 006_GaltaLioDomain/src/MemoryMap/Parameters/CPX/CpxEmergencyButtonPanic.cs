/*
 * Adds nothing beyond passing fixed index 0x3f to EmergencyButtonParam.
 */
using GaltaLio.Domain.MemoryMap.Params;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEmergencyButtonPanic : EmergencyButtonParam
    {
        public CpxEmergencyButtonPanic()
            : base(0x3f)
        {
        }
    }
}
