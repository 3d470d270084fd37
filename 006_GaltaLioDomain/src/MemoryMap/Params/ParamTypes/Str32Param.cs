/*
 * A string parameter with a fixed 32-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str32Param : StrParamBase
    {
        public Str32Param()
        {
        }

        public Str32Param(int index)
            : base(index)
        {
            Type = ParamType.Str32;

            Length = 32;
        }
    }
}
