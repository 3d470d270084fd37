/*
 * Str32Param subclass fixed to number 118, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetBackupServerAddress : Str32Param
    {
        #region Constructors

        public CpxEthernetBackupServerAddress() : base(118)
        {

        }

        #endregion
    }
}
