/*
 * Str8Param subclass fixed to number 11 whose constructor sets Value to an empty string instead of
 * leaving the base default.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCellularNetworkPrimaryServerPortNumber : Str8Param 
    {
        #region Constructors

        public CpxCellularNetworkPrimaryServerPortNumber() : base(11)
        {
            this.Value = string.Empty;
        }

        #endregion
    }
}
