/*
 * Dword parameter at index 10 initialised to a hard-coded 60000, with no Default field.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxDetectionPowerFailureAfterTime : DwordParam
    {
        public CpxDetectionPowerFailureAfterTime()
            : base(10)
        {
            Value = 60000;
        }
    }
}
