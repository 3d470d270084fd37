/*
 * Dword parameter at fixed index 290 whose value starts at Default, 27000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxDualPathConnectivityTestPeriod : DwordParam
    {
        public static readonly uint Default = 27000;

        public CpxDualPathConnectivityTestPeriod() : base(290)
        {
            Value = Default;
        }
    }
}
