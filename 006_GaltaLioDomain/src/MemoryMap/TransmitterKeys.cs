/*
 * Two Str64Param parameters with base arguments 0 and 1; neither assigns an initial Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterTcpEncryptionKey : Str64Param
    {
        public TransmitterTcpEncryptionKey() : base(0)
        {
        }
    }

    public class TransmitterSmsEncryptionKey : Str64Param
    {
        public TransmitterSmsEncryptionKey() : base(1)
        {
        }
    }
}
