/*
 * Dword parameter at fixed index 172 whose value starts at Default, 6000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetTestPeriod : DwordParam
    {
        public static readonly uint Default = 6000;

        public CpxEthernetTestPeriod() : base(172)
        {
            Value = Default;
        }
    }
}
