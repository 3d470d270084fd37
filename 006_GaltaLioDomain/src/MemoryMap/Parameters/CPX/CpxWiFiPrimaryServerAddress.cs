/*
 * Str32Param subclass fixed to number 131, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiPrimaryServerAddress : Str32Param
    {
        #region Constructors

        public CpxWiFiPrimaryServerAddress() : base(131)
        {

        }

        #endregion
    }
}
