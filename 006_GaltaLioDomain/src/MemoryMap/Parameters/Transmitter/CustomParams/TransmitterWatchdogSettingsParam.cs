/*
 * Binds the generic WatchdogSettingsParam to the transmitter's timeout and options parameter
 * types. Both constructors only forward to the base, and the second also passes an existing
 * options object.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams
{
    public class TransmitterWatchdogSettingsParam : WatchdogSettingsParam<TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>
    {
        public TransmitterWatchdogSettingsParam(WatchdogType watchdogType)
            : base(watchdogType)
        {
        }

        public TransmitterWatchdogSettingsParam(WatchdogType watchdogType, WatchdogOptionsParam options)
            : base(watchdogType, options)
        {
        }
    }
}
