/*
 * Dword parameter built with base argument 64; constructing any instance sets the shared static
 * DefaultValue to 10.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class DetectOffHookAfter : DwordParam
    {
        public static uint DefaultValue { get; set; }

        public DetectOffHookAfter() : base(64)
        {
            DefaultValue = 10;
        }
    }
}
