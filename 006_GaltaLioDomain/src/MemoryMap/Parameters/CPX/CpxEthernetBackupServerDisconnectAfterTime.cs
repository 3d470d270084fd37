/*
 * Dword parameter at fixed index 177 whose value starts at Default, 30000, each time an instance
 * is built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetBackupServerDisconnectAfterTime : DwordParam
    {
        public static readonly uint Default = 30000;

        public CpxEthernetBackupServerDisconnectAfterTime() : base(177)
        {
            Value = Default;
        }
    }
}
