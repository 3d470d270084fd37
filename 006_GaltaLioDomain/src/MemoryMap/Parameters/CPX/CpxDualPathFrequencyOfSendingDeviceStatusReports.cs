/*
 * Dword parameter at fixed index 291 whose value starts at Default, 27000, each time an instance
 * is built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxDualPathFrequencyOfSendingDeviceStatusReports : DwordParam
    {
        public static readonly uint Default = 27000;

        public CpxDualPathFrequencyOfSendingDeviceStatusReports() : base(291)
        {
            Value = Default;
        }
    }
}
