/*
 * Str32Param subclass fixed to number 2; its constructor sets no initial Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryUserPasswordApn : Str32Param
    {
        #region Constructors

        public CpxPrimaryUserPasswordApn() : base(2)
        {

        }

        #endregion
    }
}
