/*
 * Str32Param subclass built with the fixed number 127, adding no default Value of its own.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxBackupNameApn : Str32Param
    {
        #region Constructors

        public CpxBackupNameApn() : base(127)
        {

        }

        #endregion
    }
}
