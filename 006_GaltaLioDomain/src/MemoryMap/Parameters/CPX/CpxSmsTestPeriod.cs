/*
 * Dword parameter at index 2. The constructor sets 60000, while the mutable static Default holds
 * 10.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxSmsTestPeriod : DwordParam
    {
        public CpxSmsTestPeriod()
            : base(2)
        {
            Value = 60000;
        }
        
        public static uint Default = 10;
    }
}
