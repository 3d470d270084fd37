/*
 * Str32Param subclass fixed to number 132, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxWiFiBackupServerAddress : Str32Param
    {
        #region Constructors

        public CpxWiFiBackupServerAddress() : base(132)
        {

        }

        #endregion
    }
}
