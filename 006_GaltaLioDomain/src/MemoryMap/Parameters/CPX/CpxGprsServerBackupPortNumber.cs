/*
 * Str8Param subclass fixed to number 12 whose constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxGprsServerBackupPortNumber : Str8Param 
    {
        #region Constructors

        public CpxGprsServerBackupPortNumber() : base(12)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
