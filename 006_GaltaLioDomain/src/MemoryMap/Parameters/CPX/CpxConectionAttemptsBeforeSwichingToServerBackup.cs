/*
 * Dword parameter at index 8 whose constructor sets an initial value of 1 directly, without a
 * Default field.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxConectionAttemptsBeforeSwichingToServerBackup : DwordParam
    {
        public CpxConectionAttemptsBeforeSwichingToServerBackup()
            : base(8)
        {
            Value = 1;
        }
    }
}
