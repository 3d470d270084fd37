/*
 * A byte parameter built with number 23, starting with its value set to 0.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterDefaultsRestoralLock : ByteParam
    {
        public TransmitterDefaultsRestoralLock() : base(23)
        {
            Value = 0;
        }
    }
}
