/*
 * Dword parameter at fixed index 150 whose value starts at Default, 6000, each time an instance is
 * built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxAlarmHistoryNotificationDisablingDelay : DwordParam
    {
        public static readonly uint Default = 6000;

        public CpxAlarmHistoryNotificationDisablingDelay() : base(150)
        {
            Value = Default;
        }
    }
}
