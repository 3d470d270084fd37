/*
 * Adds nothing beyond passing fixed index 0x3e to EmergencyButtonParam.
 */
using GaltaLio.Domain.MemoryMap.Params;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEmergencyButtonHelp : EmergencyButtonParam
    {
        public CpxEmergencyButtonHelp()
            : base(0x3e)
        {
        }
    }
}
