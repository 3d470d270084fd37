/*
 * Str64Param subclass fixed to number 4 that sets no initial Value in its constructor.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxNetworkParameterWifiPassword : Str64Param
    {
        #region Constructors

        public CpxNetworkParameterWifiPassword() : base(4)
        {

        }

        #endregion
    }
}
