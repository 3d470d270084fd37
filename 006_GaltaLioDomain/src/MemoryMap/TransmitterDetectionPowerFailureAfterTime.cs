/*
 * A dword parameter built with number 7 whose value starts at 60000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDetectionPowerFailureAfterTime : DwordParam
    {
        public TransmitterDetectionPowerFailureAfterTime() : base(7)
        {
            Value = 60000;
        }
    }
}
