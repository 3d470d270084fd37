/*
 * Str32Param fixed to number 130 that also exposes a static single-space string named WpsMode.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxNetworkParameterWifiName : Str32Param
    {
        #region Constructors

        public CpxNetworkParameterWifiName() : base(130)
        {

        }

        #endregion

        public static readonly string WpsMode = " ";
    }
}
