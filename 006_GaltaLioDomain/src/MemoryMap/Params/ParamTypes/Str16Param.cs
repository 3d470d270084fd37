/*
 * A string parameter with a fixed 16-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str16Param : StrParamBase
    {
        public Str16Param()
        {
        }

        public Str16Param(int index)
            : base(index)
        {
            Type = ParamType.Str16;

            Length = 16;
        }
    }
}
