/*
 * A string parameter with a fixed 256-byte length, which only the indexed constructor sets.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class Str256Param : StrParamBase
    {
        public Str256Param()
        {
        }

        public Str256Param(int index)
            : base(index)
        {
            Type = ParamType.Str256;

            Length = 256;
        }
    }
}
