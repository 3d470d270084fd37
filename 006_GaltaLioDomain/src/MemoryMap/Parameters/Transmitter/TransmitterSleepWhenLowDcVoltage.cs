/*
 * A word parameter for the DcSleepTreshold slot, holding one 16-bit value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSleepWhenLowDcVoltage : WordParam
    {
        public TransmitterSleepWhenLowDcVoltage()
            : base((int) TransmitterParams.DcSleepTreshold)
        {
        }
    }
}
