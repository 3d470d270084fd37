/*
 * A byte parameter built with number 8 that views its byte as a ProtocolType through unchecked
 * casts.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSecondDtmfProtocol : ByteParam
    {
        public ProtocolType Protocol
        {
            get => (ProtocolType)Value;
            set => Value = (byte)value;
        }

        public TransmitterSecondDtmfProtocol() : base(8)
        {
        }
    }
}
