/*
 * Dword parameter at fixed index 266; no value is assigned.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiTestPeriod : DwordParam
    {
        public CpxWiFiTestPeriod() : base(266)
        {
        }
    }
}
