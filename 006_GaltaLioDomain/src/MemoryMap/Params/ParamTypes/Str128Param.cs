/*
 * A string parameter with a fixed 128-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str128Param : StrParamBase
    {
        public Str128Param()
        {
        }

        public Str128Param(int index)
            : base(index)
        {
            Type = ParamType.Str128;

            Length = 128;
        }
    }
}
