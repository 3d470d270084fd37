/*
 * Dword parameter at fixed index 270 whose value starts at Default, 30000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiBackupServerDisconnectAfterTime : DwordParam
    {
        public static readonly uint Default = 30000;

        public CpxWiFiBackupServerDisconnectAfterTime() : base(270)
        {
            Value = Default;
        }
    }
}
