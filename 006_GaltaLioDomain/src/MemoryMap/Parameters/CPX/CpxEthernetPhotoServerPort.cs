/*
 * Str8Param subclass fixed to number 23 whose constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxEthernetPhotoServerPort : Str8Param 
    {
        #region Constructors

        public CpxEthernetPhotoServerPort() : base(23)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
