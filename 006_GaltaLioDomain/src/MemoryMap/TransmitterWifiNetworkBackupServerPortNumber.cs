/*
 * A Str8Param with the fixed constructor argument 3, also used by
 * TransmitterGprsServerBackupPortNumber.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterWifiNetworkBackupServerPortNumber : Str8Param
    {
        public TransmitterWifiNetworkBackupServerPortNumber() : base(3) { }
    }
}
