/*
 * Str32Param subclass fixed to number 117, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPrimaryServerAddress : Str32Param
    {
        #region Constructors

        public CpxEthernetPrimaryServerAddress() : base(117)
        {

        }

        #endregion
    }
}
