/*
 * A dword parameter built by passing the fixed number 5 to DwordParam, adding nothing else.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterServerIntervalBetweenConnectionAttempts : DwordParam
    {
        public TransmitterServerIntervalBetweenConnectionAttempts() : base(5)
        {
        }
    }
}
