/*
 * Str32Param subclass fixed to number 4, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxGprsServerBackupAddress : Str32Param 
    {
        #region Constructors

        public CpxGprsServerBackupAddress() : base(4)
        {

        }

        #endregion
    }
}
