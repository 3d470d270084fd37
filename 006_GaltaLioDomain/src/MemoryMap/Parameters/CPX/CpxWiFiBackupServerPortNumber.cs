/*
 * Str8Param subclass fixed to number 20; its constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiBackupServerPortNumber : Str8Param 
    {
        #region Constructors

        public CpxWiFiBackupServerPortNumber() : base(20)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
