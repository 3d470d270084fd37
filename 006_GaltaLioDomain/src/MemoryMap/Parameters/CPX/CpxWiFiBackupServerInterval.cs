/*
 * Dword parameter at fixed index 269 whose value starts at Default, 7000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiBackupServerInterval : DwordParam
    {
        public static readonly uint Default = 7000;

        public CpxWiFiBackupServerInterval() : base(269)
        {
            Value = Default;
        }
    }
}
