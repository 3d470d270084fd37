/*
 * Adds nothing beyond passing fixed index 0x3d to EmergencyButtonParam.
 */
using GaltaLio.Domain.MemoryMap.Params;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEmergencyButtonFire : EmergencyButtonParam
    {
        public CpxEmergencyButtonFire()
            : base(0x3d)
        {
        }
    }
}
