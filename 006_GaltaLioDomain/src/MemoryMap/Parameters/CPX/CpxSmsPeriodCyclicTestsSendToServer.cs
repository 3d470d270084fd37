/*
 * Str8Param subclass fixed to number 13, with no initial Value set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsPeriodCyclicTestsSendToServer : Str8Param 
    {
        #region Constructors

        public CpxSmsPeriodCyclicTestsSendToServer() : base(13)
        {
        }

        #endregion
    }
}
