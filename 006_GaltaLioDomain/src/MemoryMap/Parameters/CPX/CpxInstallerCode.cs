/*
 * Str8Param fixed to number 1 whose Value starts as Constants.DefaultControlPanelInstallerCode
 * from GaltaLio.Utils.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxInstallerCode : Str8Param 
    {
        #region Constructors

        public CpxInstallerCode() : base(1)
        {
            this.Value = Constants.DefaultControlPanelInstallerCode;
        }

        #endregion
    }
}
