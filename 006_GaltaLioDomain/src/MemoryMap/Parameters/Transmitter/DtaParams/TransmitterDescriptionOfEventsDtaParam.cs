/*
 * Pooled string-data parameter at index 22 whose length is supplied by the caller.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams
{
    public class TransmitterDescriptionOfEventsDtaParam : DtaParamInPoolStrData
    {
        public TransmitterDescriptionOfEventsDtaParam(int length)
            : base(22, length)
        {
        }
    }
}
