/*
 * Str8Param subclass fixed to number 19; its constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiPrimaryServerPortNumber : Str8Param 
    {
        #region Constructors

        public CpxWiFiPrimaryServerPortNumber() : base(19)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
