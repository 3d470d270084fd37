/*
 * Str64Param subclass fixed to number 0; no initial Value is set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxTcpEncryptionKey : Str64Param
    {
        #region Constructors

        public CpxTcpEncryptionKey() : base(0)
        {

        }

        #endregion
    }
}
