/*
 * Str32Param subclass fixed to number 41, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSim2PhotoServerAddress : Str32Param
    {
        #region Constructors

        public CpxSim2PhotoServerAddress() : base(41)
        {

        }

        #endregion
    }
}
