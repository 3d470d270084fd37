/*
 * An integer-array pool parameter for the ActivationOutputByInputAndNetworkAvailable slot. Its
 * length comes from the caller, and the base class handles serialization.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterActiveOutputByInputAndNetworkAvailable : DtaParamInPoolIntData
    {
        public TransmitterActiveOutputByInputAndNetworkAvailable(int length)
            : base((int)TransmitterDtaParams.ActivationOutputByInputAndNetworkAvailable, length)
        {
        }
    }
}
