/*
 * Dword parameter at fixed index 170; the constructor assigns no value of its own.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPrimaryServerNumberOfConnectionAttempts : DwordParam
    {
        public CpxEthernetPrimaryServerNumberOfConnectionAttempts() : base(170)
        {
        }
    }
}
