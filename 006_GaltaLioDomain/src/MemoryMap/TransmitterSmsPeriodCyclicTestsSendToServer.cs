/*
 * A Str8Param with the fixed constructor argument 4 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsPeriodCyclicTestsSendToServer : Str8Param
    {
        public TransmitterSmsPeriodCyclicTestsSendToServer() : base(4) { }
    }
}
