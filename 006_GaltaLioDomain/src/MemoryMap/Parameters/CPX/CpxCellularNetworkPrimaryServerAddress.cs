/*
 * Str32Param subclass fixed to number 3; numbers repeat across the Str8, Str16, Str32, Str64 and
 * Word parameter types.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCellularNetworkPrimaryServerAddress : Str32Param
    {
        #region Constructors

        public CpxCellularNetworkPrimaryServerAddress() : base(3)
        {

        }

        #endregion
    }
}
