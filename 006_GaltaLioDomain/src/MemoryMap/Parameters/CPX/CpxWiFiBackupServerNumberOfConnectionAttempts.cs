/*
 * Dword parameter at fixed index 265 whose value starts at Default, 1, each time an instance is
 * built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiBackupServerNumberOfConnectionAttempts : DwordParam
    {
        public static readonly uint Default = 1;

        public CpxWiFiBackupServerNumberOfConnectionAttempts() : base(265)
        {
            Value = Default;
        }
    }
}
