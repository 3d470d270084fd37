/*
 * Str8Param subclass fixed to number 18 whose constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetBackupServerPortNumber : Str8Param 
    {
        #region Constructors

        public CpxEthernetBackupServerPortNumber() : base(18)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
