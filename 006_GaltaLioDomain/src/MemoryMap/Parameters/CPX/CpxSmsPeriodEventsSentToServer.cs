/*
 * Str8Param subclass fixed to number 14, with no initial Value set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPeriodEventsSentToServer : Str8Param 
    {
        #region Constructors

        public CpxSmsPeriodEventsSentToServer() : base(14)
        {

        }

        #endregion
    }
}
