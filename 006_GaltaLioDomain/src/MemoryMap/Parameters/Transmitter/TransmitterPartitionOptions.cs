/*
 * An integer-array pool parameter for the PartitionOptions slot, whose length is supplied by the
 * caller.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterPartitionOptions : DtaParamInPoolIntData
    {
        public TransmitterPartitionOptions(int length) : base((int) TransmitterDtaParams.PartitionOptions, length)
        {
        }
    }
}
