/*
 * A Str8Param with the fixed constructor argument 3, also used by
 * TransmitterWifiNetworkBackupServerPortNumber.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterGprsServerBackupPortNumber : Str8Param
    {
        public TransmitterGprsServerBackupPortNumber() : base(3) { }
    }
}
