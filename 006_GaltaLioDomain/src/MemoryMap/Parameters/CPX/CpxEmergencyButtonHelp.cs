using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.SectionInfo;
using GaltaLio.Tcl.Configurations;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    /// <summary>
    /// Help emergency button setting at 0x3E.
    /// </summary>
    public class CpxEmergencyButtonHelp : EmergencyButtonParam
    {
        public CpxEmergencyButtonHelp()
            : base(0x3e)
        {
        }
    }
}
