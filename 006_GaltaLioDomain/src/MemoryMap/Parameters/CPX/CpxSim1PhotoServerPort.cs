/*
 * Str8Param subclass fixed to number 21; its constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSim1PhotoServerPort : Str8Param 
    {
        #region Constructors

        public CpxSim1PhotoServerPort() : base(21)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
