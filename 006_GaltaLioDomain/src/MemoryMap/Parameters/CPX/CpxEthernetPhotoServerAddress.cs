/*
 * Str32Param subclass fixed to number 42, with no initial Value set here.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPhotoServerAddress : Str32Param
    {
        #region Constructors

        public CpxEthernetPhotoServerAddress() : base(42)
        {

        }

        #endregion
    }
}
