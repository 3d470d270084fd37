/*
 * A Str8Param with constructor argument 1 whose Value starts from a fixed literal.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterPin1Code : Str8Param
    {
        public TransmitterPin1Code() : base(1)
        {
            Value = "1111";
        }
    }
}
