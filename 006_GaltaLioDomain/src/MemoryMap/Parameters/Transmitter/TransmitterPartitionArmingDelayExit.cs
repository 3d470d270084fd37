/*
 * An integer-array pool parameter for the PartitionArmingDelayExit slot, sized by the length the
 * caller passes in.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterPartitionArmingDelayExit : DtaParamInPoolIntData
    {
        public TransmitterPartitionArmingDelayExit(int length) 
            : base((int)TransmitterDtaParams.PartitionArmingDelayExit, length)
        {

        }
    }
}
