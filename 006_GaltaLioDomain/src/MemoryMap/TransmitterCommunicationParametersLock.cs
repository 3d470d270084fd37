/*
 * A byte parameter built with number 22 whose value starts explicitly at 0.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterCommunicationParametersLock : ByteParam
    {
        public TransmitterCommunicationParametersLock() : base(22)
        {
            Value = 0;
        }
    }
}
