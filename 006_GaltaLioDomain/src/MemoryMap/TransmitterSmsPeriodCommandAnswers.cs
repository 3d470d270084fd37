/*
 * A Str8Param with the fixed constructor argument 7 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSmsPeriodCommandAnswers : Str8Param
    {
        public TransmitterSmsPeriodCommandAnswers() : base(7) { }
    }
}
