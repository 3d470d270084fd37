/*
 * A word parameter for the BatterySleepTreshold slot, holding a single 16-bit value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSleepWhenBatteryVoltageLessThan : WordParam
    {
        public TransmitterSleepWhenBatteryVoltageLessThan()
            : base((int) TransmitterParams.BatterySleepTreshold)
        {
        }
    }
}
