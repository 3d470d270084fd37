/*
 * An integer-array pool parameter for the InputsSensitivity slot, whose length is supplied by the
 * caller.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterInputsSensitivity : DtaParamInPoolIntData
    {
        public TransmitterInputsSensitivity(int length) : base((int) TransmitterDtaParams.InputsSensitivity, length)
        {
        }
    }
}
