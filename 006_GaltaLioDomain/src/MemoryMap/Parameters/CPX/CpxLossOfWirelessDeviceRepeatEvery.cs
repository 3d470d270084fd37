/*
 * Dword parameter at fixed index 243 whose value starts at Default, 2160000, on construction.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxLossOfWirelessDeviceRepeatEvery : DwordParam
    {
        public static readonly uint Default = 2160000;

        public CpxLossOfWirelessDeviceRepeatEvery() : base(243)
        {
            Value = Default;
        }
    }
}
