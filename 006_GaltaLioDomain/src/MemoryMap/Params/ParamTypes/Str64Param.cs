/*
 * A string parameter with a fixed 64-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str64Param : StrParamBase
    {
        public Str64Param()
        {
        }

        public Str64Param(int index)
            : base(index)
        {
            Type = ParamType.Str64;

            Length = 64;
        }
    }
}
