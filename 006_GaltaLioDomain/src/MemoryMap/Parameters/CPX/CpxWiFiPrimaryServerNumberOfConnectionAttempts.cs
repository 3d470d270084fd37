/*
 * Dword parameter at fixed index 264 whose value starts at Defult, 1, each time an instance is
 * built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiPrimaryServerNumberOfConnectionAttempts : DwordParam
    {
        public static readonly uint Defult = 1;

        public CpxWiFiPrimaryServerNumberOfConnectionAttempts() : base(264)
        {
            Value = Defult;
        }
    }
}
