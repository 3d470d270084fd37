/*
 * Str32Param subclass fixed to number 0, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPrimaryNameApn : Str32Param 
    {
        #region Constructors

        public CpxPrimaryNameApn() : base(0)
        {

        }

        #endregion
    }
}
