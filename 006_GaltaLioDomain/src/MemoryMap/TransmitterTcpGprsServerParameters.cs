/*
 * Five Str16Param parameters at base arguments 18 to 22. The first four set Value to an empty
 * string on construction, while CidAccountNumberParam assigns nothing and drops the Transmitter
 * prefix of its neighbours.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterBackupServerPhoneNumber : Str16Param
    {
        public TransmitterBackupServerPhoneNumber() : base(18)
        {
            // Set after the base constructor runs, so a new instance starts empty regardless of
            // what the base stored.
            Value = string.Empty;
        }
    }

    public class TransmitterFirmwareCode : Str16Param
    {
        public TransmitterFirmwareCode() : base(19)
        {
            Value = string.Empty;
        }
    }

    public class TransmitterMonitoringCode : Str16Param
    {
        public TransmitterMonitoringCode() : base(20)
        {
            Value = string.Empty;
        }
    }

    public class TransmitterSmartConnectInstallerCode : Str16Param
    {
        public TransmitterSmartConnectInstallerCode() : base(21)
        {
            Value = string.Empty;
        }
    }

    public class CidAccountNumberParam : Str16Param
    {
        public CidAccountNumberParam() : base(22)
        {
        }
    }
}
