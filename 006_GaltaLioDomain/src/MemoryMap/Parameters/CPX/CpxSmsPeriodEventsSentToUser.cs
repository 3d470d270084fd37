/*
 * Str8Param subclass fixed to number 15, with no initial Value set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPeriodEventsSentToUser : Str8Param 
    {
        #region Constructors

        public CpxSmsPeriodEventsSentToUser() : base(15)
        {

        }

        #endregion
    }
}
