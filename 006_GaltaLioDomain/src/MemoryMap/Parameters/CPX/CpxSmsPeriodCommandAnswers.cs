/*
 * Str8Param subclass fixed to number 16, with no initial Value set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPeriodCommandAnswers : Str8Param 
    {
        #region Constructors

        public CpxSmsPeriodCommandAnswers() : base(16)
        {

        }

        #endregion
    }
}
