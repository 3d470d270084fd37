/*
 * A Str8Param with the fixed constructor argument 15 and no default.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterSim2CardPin : Str8Param
    {
        public TransmitterSim2CardPin() : base(15) { }
    }
}
