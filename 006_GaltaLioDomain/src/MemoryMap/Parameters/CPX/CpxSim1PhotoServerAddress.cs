/*
 * Str32Param subclass fixed to number 133, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSim1PhotoServerAddress : Str32Param
    {
        #region Constructors

        public CpxSim1PhotoServerAddress() : base(133)
        {

        }

        #endregion
    }
}
