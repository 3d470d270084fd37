/*
 * A dword parameter built by passing the fixed number 6 to DwordParam.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsModeAfterFailedConnectionAttempts : DwordParam
    {
        public TransmitterSmsModeAfterFailedConnectionAttempts() : base(6)
        {
        }
    }
}
