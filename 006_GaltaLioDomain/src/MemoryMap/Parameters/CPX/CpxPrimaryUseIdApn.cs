/*
 * Str32Param subclass fixed to number 1, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryUseIdApn : Str32Param
    {
        #region Constructors

        public CpxPrimaryUseIdApn() : base(1)
        {

        }

        #endregion
    }
}
