/*
 * Binds the ActivationOutputByInputAndNetworkNotAvailable pool slot to the integer-array parameter
 * base. The caller supplies the byte length, and the base class does all of the reading and
 * writing.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterActivationOutputByInputAndNetworkNotAvailable : DtaParamInPoolIntData
    {
        public TransmitterActivationOutputByInputAndNetworkNotAvailable(int length)
            : base((int) TransmitterDtaParams.ActivationOutputByInputAndNetworkNotAvailable, length)
        {

        }
    }
}
