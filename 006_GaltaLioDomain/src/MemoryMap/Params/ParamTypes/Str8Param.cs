/*
 * A string parameter with a fixed 8-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str8Param : StrParamBase
    {
        public Str8Param()
        {
        }

        public Str8Param(int index)
            : base(index)
        {
            Type = ParamType.Str8;

            Length = 8;
        }
    }
}
