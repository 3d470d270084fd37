/*
 * An integer-array parameter for the PartitionInputs slot, in which each Values element is one
 * partition's bit mask of assigned inputs.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterPartitionInputs : DtaParamInPoolIntData
    {
        public TransmitterPartitionInputs(int length) : base((int) TransmitterDtaParams.PartitionInputs, length)
        {
        }

        /// <summary>
        /// Tests bit inputNumber of that partition's mask. With Values[1] = 5, inputs 0 and 2 of
        /// partition 1 read as assigned.
        /// </summary>
        public bool GetInputAssignedToPartitiont(int partitionNumber, int inputNumber)
        {
            return (Values[partitionNumber] & (1 << inputNumber)) != 0;
        }

        public void SetInputAssignedToPartitiont(int partitionNumber, int inputNumber, bool value)
        {
            var mask = 1 << inputNumber;
            Values[partitionNumber] = (uint) (value
                ? Values[partitionNumber] | mask
                : Values[partitionNumber] & ~mask);
        }
    }
}
