/*
 * A word parameter for the SmartconnectConfig slot whose two lowest bits are exposed as flags: bit
 * 0 means enabled and bit 1 means remote arming.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmartConnectConfiguration : WordParam
    {
        private readonly ushort EF_SC_CONFIG_MSK_ENABLE = 0x0001;
        private readonly ushort EF_SC_CONFIG_MSK_REMOTE_ARM = 0x0002;

        public bool IsEnabled
        {
            get => (Value & EF_SC_CONFIG_MSK_ENABLE) != 0;
            // Each setter changes only its own bit. For example, setting IsEnabled to false on
            // 0x0003 leaves 0x0002. The ushort cast is needed because the bitwise result is an
            // int.
            set => Value =
                (ushort) (value
                    ? Value | EF_SC_CONFIG_MSK_ENABLE
                    : Value & ~EF_SC_CONFIG_MSK_ENABLE);
        }

        public bool IsRemotelyArmed
        {
            get => (Value & EF_SC_CONFIG_MSK_REMOTE_ARM) != 0;
            set => Value =
                (ushort) (value
                    ? Value | EF_SC_CONFIG_MSK_REMOTE_ARM
                    : Value & ~EF_SC_CONFIG_MSK_REMOTE_ARM);
        }

        public TransmitterSmartConnectConfiguration()
            : base((int) TransmitterParams.SmartconnectConfig)
        {
        }
    }
}
