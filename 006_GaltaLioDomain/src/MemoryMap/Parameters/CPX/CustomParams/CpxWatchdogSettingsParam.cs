/*
 * Binds the generic WatchdogSettingsParam to the Cpx timeout and options parameter types and
 * passes the watchdog type straight to the base constructor.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX.CustomParams
{
    public class CpxWatchdogSettingsParam : WatchdogSettingsParam<CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>
    {
        public CpxWatchdogSettingsParam(WatchdogType watchdogType) : base(watchdogType)
        {
        }
    }
}
