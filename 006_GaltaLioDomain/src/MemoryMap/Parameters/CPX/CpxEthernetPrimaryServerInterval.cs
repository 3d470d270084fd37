/*
 * Dword parameter at fixed index 173; the constructor assigns no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPrimaryServerInterval : DwordParam
    {
        public CpxEthernetPrimaryServerInterval() : base(173)
        {
        }
    }
}
