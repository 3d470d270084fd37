/*
 * Str32Param subclass fixed to number 129; unlike the port parameters, it sets no initial Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxBackupUserPasswordApn : Str32Param
    {
        #region Constructors

        public CpxBackupUserPasswordApn() : base(129)
        {

        }

        #endregion
    }
}
