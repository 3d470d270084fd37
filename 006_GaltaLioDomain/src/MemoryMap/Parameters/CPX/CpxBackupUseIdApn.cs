/*
 * Str32Param subclass fixed to number 128; it keeps whatever Value the base constructor leaves.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxBackupUseIdApn : Str32Param
    {
        #region Constructors

        public CpxBackupUseIdApn() : base(128)
        {

        }

        #endregion
    }
}
