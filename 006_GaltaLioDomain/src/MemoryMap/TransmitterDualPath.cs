/*
 * Two dword parameters with base arguments 92 and 93. Each copies its own static readonly Default
 * of 27000 into Value on construction, so a fresh instance already carries that setting.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDualPathConnectivityTestPeriod : DwordParam
    {
        public static readonly uint Default = 27000;

        public TransmitterDualPathConnectivityTestPeriod() : base(92)
        {
            Value = Default;
        }
    }

    public class TransmitterDualPathFrequencyOfSendingDeviceStatusReports : DwordParam
    {
        public static readonly uint Default = 27000;

        public TransmitterDualPathFrequencyOfSendingDeviceStatusReports() : base(93)
        {
            Value = Default;
        }
    }
}
