/*
 * A Str8Param with the fixed constructor argument 14 and no default value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterEthernetBackupServerPortNumber : Str8Param
    {
        public TransmitterEthernetBackupServerPortNumber() : base(14) { }
    }
}
