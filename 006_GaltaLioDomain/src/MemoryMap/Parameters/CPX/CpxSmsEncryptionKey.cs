/*
 * Str64Param subclass fixed to number 1; no initial Value is set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsEncryptionKey : Str64Param
    {
        #region Constructors

        public CpxSmsEncryptionKey() : base(1)
        {

        }

        #endregion
    }
}
