/*
 * A Str8Param with the fixed constructor argument 13 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEthernetPrimaryServerPortNumber : Str8Param
    {
        public TransmitterEthernetPrimaryServerPortNumber() : base(13) { }
    }
}
