/*
 * Dword parameter at index 9 whose constructor copies the static Default of 1 into Value; static
 * initialisation finishes before any instance is built.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxConectionAttemptsBeforeSwichingToServerPrimary : DwordParam
    {
        public CpxConectionAttemptsBeforeSwichingToServerPrimary()
            : base(9)
        {
            Value = Default;
        }
        public static readonly uint Default = 1;
    }
}
