/*
 * A Str8Param with constructor argument 8 whose Value starts as
 * Constants.DefaultTransmitterInstallerCode.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterInstallerCode : Str8Param
    {
        public TransmitterInstallerCode() : base(8)
        {
            Value = Constants.DefaultTransmitterInstallerCode;
        }
    }
}
