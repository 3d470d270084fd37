/*
 * A Str8Param with constructor argument 0 whose Value starts as
 * Constants.DefaultTransmitterServiceCode.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterServiceCode : Str8Param
    {
        public TransmitterServiceCode() : base(0)
        {
            Value = Constants.DefaultTransmitterServiceCode;
        }
    }
}
