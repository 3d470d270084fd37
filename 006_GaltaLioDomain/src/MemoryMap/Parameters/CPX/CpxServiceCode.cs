/*
 * Str8Param fixed to number 0 whose Value starts as Constants.DefaultControlPanelServiceCode from
 * GaltaLio.Utils.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxServiceCode : Str8Param 
    {
        #region Constructors

        public CpxServiceCode() : base(0)
        {
            this.Value = Constants.DefaultControlPanelServiceCode;
        }

        #endregion
    }
}
