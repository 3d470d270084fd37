/*
 * A Str8Param with the fixed constructor argument 6 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsPeriodEventsSentToUser : Str8Param
    {
        public TransmitterSmsPeriodEventsSentToUser() : base(6) { }
    }
}
