/*
 * Str8Param subclass fixed to number 17 whose constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPrimaryServerPortNumber : Str8Param 
    {
        #region Constructors

        public CpxEthernetPrimaryServerPortNumber() : base(17)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
