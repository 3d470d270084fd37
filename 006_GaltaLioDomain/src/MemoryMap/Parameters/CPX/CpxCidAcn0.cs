/*
 * WordParam subclass fixed to number 3, with no memory block lookup.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxCidAcn0 : WordParam 
    {
        #region Constructors

        public CpxCidAcn0() : base(3)
        {

        }

        #endregion
    }
}
