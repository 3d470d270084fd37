/*
 * Str8Param subclass fixed to number 22; its constructor starts Value as an empty string.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSim2PhotoServerPort : Str8Param 
    {
        #region Constructors

        public CpxSim2PhotoServerPort() : base(22)
        {
            Value = string.Empty;
        }

        #endregion
    }
}
