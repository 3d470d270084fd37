/*
 * A dword parameter built by passing the fixed number 3 to DwordParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterWiFiTestPeriod : DwordParam
    {
        public TransmitterWiFiTestPeriod() : base(3)
        {
        }
    }
}
