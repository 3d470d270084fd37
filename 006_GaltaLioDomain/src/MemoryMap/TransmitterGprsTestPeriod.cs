/*
 * A dword parameter built by passing the fixed number 3 to DwordParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterGprsTestPeriod : DwordParam
    {
        public TransmitterGprsTestPeriod() : base(3)
        {
        }
    }
}
