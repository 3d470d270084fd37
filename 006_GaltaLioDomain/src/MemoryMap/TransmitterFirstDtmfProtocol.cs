/*
 * A byte parameter built with number 7 that views its byte as a ProtocolType, cast both ways
 * without range checks.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterFirstDtmfProtocol : ByteParam
    {
        public ProtocolType Protocol
        {
            get => (ProtocolType)Value;
            set => Value = (byte)value;
        }

        public TransmitterFirstDtmfProtocol() : base(7)
        {
        }
    }
}
