using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    /// <summary>
    /// Global option flags in Dword parameter 0, starting with all bits cleared. Each property
    /// reads or writes one bit and leaves the others as they are.
    /// </summary>
    public class TransmitterGlobalOptions : DwordParam
    {
        /// <summary>
        /// Bit 8.
        /// </summary>
        private const uint SendSmsImmediatelyMask = 0b_0000_0000_0000_0000_0000_0001_0000_0000;
        /// <summary>
        /// Bit 7.
        /// </summary>
        private const uint ConnectPrimaryServerFirstGprsMask = 0b_0000_0000_0000_0000_0000_0000_1000_0000;
        /// <summary>
        /// Bit 20.
        /// </summary>
        private const uint EmbeddedHttpServerMask = 0b_0000_0000_0001_0000_0000_0000_0000_0000;
        /// <summary>
        /// Bit 21.
        /// </summary>
        private const uint DualSimMask = 0b_0000_0000_0010_0000_0000_0000_0000_0000;
        /// <summary>
        /// Bit 18.
        /// </summary>
        private const uint IsConnectPrimaryServerFirstEthMask = 0b_0000_0000_0000_0100_0000_0000_0000_0000;
        /// <summary>
        /// Bit 31, the top bit of the dword.
        /// </summary>
        private const uint NonVolatileEventsMask = 0b_1000_0000_0000_0000_0000_0000_0000_0000;
        /// <summary>
        /// Bit 19.
        /// </summary>
        private const uint NotConnectPrimaryServerFirstWifiMask = 0b_0000_0000_0000_1000_0000_0000_0000_0000;
        /// <summary>
        /// Bit 12.
        /// </summary>
        private const uint DualPathMask = 0b_0000_0000_0000_0000_0001_0000_0000_0000;

        // Cyclic tests registered in the system log will be sent to the central station.
        public static uint CyclicTestsSendToServerMask = 0x00000008;
        public bool IsDualSim
        {
            get => GetMask(DualSimMask);
            set => SetMask(DualSimMask, value);
        }
        public bool IsCyclicTestsSendToServer
        {
            get => (Value & CyclicTestsSendToServerMask) != 0;
            set => Value = value ? Value | CyclicTestsSendToServerMask : Value & ~CyclicTestsSendToServerMask;
        }
        // Events that are registered in the system log are sent to the server.
        public static uint EventsSentToServerMask = 0x00000004;
        public bool IsEventsSentToServer
        {
            get => (Value & EventsSentToServerMask) != 0;
            set => Value = value ? Value | EventsSentToServerMask : Value & ~EventsSentToServerMask;
        }
        // Events that are registered in the system log are sent to the user in the form of SMS. 
        public static uint EventsSentToUserMask = 0x00000010;
        public bool IsEventsSentToUser
        {
            get => (Value & EventsSentToUserMask) != 0;
            set => Value = value ? Value | EventsSentToUserMask : Value & ~EventsSentToUserMask;
        }
        // If the transmitter checks the availability of features via SMS, then it will send back the answers if this bit is set to 1.
        public static uint CommandAnswersMask = 0x00000020;
        public bool IsCommandAnswers
        {
            get => (Value & CommandAnswersMask) != 0;
            set => Value = value ? Value | CommandAnswersMask : Value & ~CommandAnswersMask;
        }
        // The message is sent immediately and no next alarm messages are accepted until the first sent message is confirmed.
        // The limit on the queue of alarm messages is exceeded.
        public bool IsSendSMSImmediately
        {
            get => (Value & SendSmsImmediatelyMask) != 0;
            set => Value = value ? Value | SendSmsImmediatelyMask : Value & ~SendSmsImmediatelyMask;
        }
        // When connection attempts are made in order one by one, connect to the primary server first.
        public bool IsConnectPrimaryServerFirstGprs
        {
            get => (Value & ConnectPrimaryServerFirstGprsMask) != 0;
            set => Value = value ? Value | ConnectPrimaryServerFirstGprsMask : Value & ~ConnectPrimaryServerFirstGprsMask;
        }

        public bool IsEmbeddedHttpServer
        {
            get => (Value & EmbeddedHttpServerMask) != 0;
            set => Value = value ? Value | EmbeddedHttpServerMask : Value & ~EmbeddedHttpServerMask;
        }

        public bool IsConnectPrimaryServerFirstEth
        {
            get => (Value & IsConnectPrimaryServerFirstEthMask) != 0;
            set => Value = value ? Value | IsConnectPrimaryServerFirstEthMask : Value & ~IsConnectPrimaryServerFirstEthMask;
        }

        public bool EnableNonVolatileEvents
        {
            get => (Value & NonVolatileEventsMask) != 0;
            set => Value = value ? Value | NonVolatileEventsMask : Value & ~NonVolatileEventsMask;
        }

        /// <summary>
        /// Bit 22. Together with the masks above, it must not overlap another flag, or two
        /// properties would share a bit.
        /// </summary>
        public static uint WiFiWpsEnableMask = 0x0040_0000;
        public bool WiFiWpsEnable
        {
            get => (Value & WiFiWpsEnableMask) != 0;
            set => Value = value ? Value | WiFiWpsEnableMask : Value & ~WiFiWpsEnableMask;
        }
        // Не соединяться с основным сервером в первую очередь, если запущено WiFi
        public bool IsNotConnectPrimaryServerFirstWifi
        {
            get => (Value & NotConnectPrimaryServerFirstWifiMask) != 0;
            set => Value = value ? Value | NotConnectPrimaryServerFirstWifiMask : Value & ~NotConnectPrimaryServerFirstWifiMask;
        }

        public bool IsDualPath
        {
            get => (Value & DualPathMask) != 0;
            set => Value = value ? Value | DualPathMask : Value & ~DualPathMask;
        }

        public TransmitterGlobalOptions() : base(0)
        {
            Value = 0;
        }
    }
}
