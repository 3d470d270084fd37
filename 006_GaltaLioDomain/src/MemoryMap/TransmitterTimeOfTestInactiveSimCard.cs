/*
 * Dword parameter at base argument 80 exposing a static readonly Default of 4320000.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterTimeOfTestInactiveSimCard : DwordParam
    {
        public TransmitterTimeOfTestInactiveSimCard() : base(80)
        {
        }

        public static readonly uint Default = 4320000;
    }
}
