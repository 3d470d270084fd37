/*
 * String parameter at fixed index 3, starting as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryServerPhoneNumber : Str16Param
    {
        public CpxPrimaryServerPhoneNumber() : base(3)
        {
            Value = string.Empty;
        }
    }
}
