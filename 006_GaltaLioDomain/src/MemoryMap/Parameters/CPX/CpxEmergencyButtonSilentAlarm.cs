/*
 * Adds nothing beyond passing fixed index 0x41 to EmergencyButtonParam.
 */
using GaltaLio.Domain.MemoryMap.Params;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEmergencyButtonSilentAlarm : EmergencyButtonParam
    {
        public CpxEmergencyButtonSilentAlarm()
            : base(0x41)
        {
        }
    }
}
