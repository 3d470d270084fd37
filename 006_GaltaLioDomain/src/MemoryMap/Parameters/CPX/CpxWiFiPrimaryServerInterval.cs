/*
 * Dword parameter at fixed index 267; the constructor assigns no value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiPrimaryServerInterval : DwordParam
    {
        public CpxWiFiPrimaryServerInterval() : base(267)
        {
        }
    }
}
