/*
 * Dword parameter at fixed index 176 whose value starts at Default, 7000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetBackupServerInterval : DwordParam
    {
        public static readonly uint Default = 7000;

        public CpxEthernetBackupServerInterval() : base(176)
        {
            Value = Default;
        }
    }
}
