/*
 * A dword parameter built with the fixed number 4 passed to DwordParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsTestPeriod : DwordParam
    {
        public TransmitterSmsTestPeriod() : base(4)
        {
        }
    }
}
