/*
 * A Str8Param with the fixed constructor argument 5 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsPeriodEventsSentToServer : Str8Param
    {
        public TransmitterSmsPeriodEventsSentToServer() : base(5) { }
    }
}
