/*
 * An integer-array pool parameter for the PartitionArmingDelayEntry slot, sized by the length the
 * caller passes in.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterPartitionArmingDelayEntry : DtaParamInPoolIntData
    {
        public TransmitterPartitionArmingDelayEntry(int length)
            : base((int) TransmitterDtaParams.PartitionArmingDelayEntry, length)
        {
        }
    }
}
