/*
 * Treats the dword at index 0 as a set of independent option flags. Each bool property tests its
 * own single-bit mask against Value. On write it ORs that bit in, or clears it with AND-NOT, and
 * writes the whole dword back, so every other bit keeps its state. The constructor zeroes Value,
 * so all flags read false until set.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxGlobalOptions : DwordParam
    {
        /// <summary>
        /// Each mask is one bit, and the list is not in bit order. Bits 0, 1, 6, 9-11, 13, 15, 16,
        /// 21 and 23-31 have no property here, so setters pass them through unchanged.
        /// </summary>
        const uint CyclicTestsSendToServerMask = 0x00000008;
        const uint DualSimEnableMask = 0x00004000;
        const uint EventsSentToServerMask = 0x00000004;
        const uint EventsSentToUserMask = 0x00000010;
        const uint CommandAnswersMask = 0x00000020;
        const uint NotConnectPrimaryServerFirstGprsMask = 0x00000080;
        const uint SendSmsImmediatelyMask = 0x00000100;
        const uint FlushSmsFifoOnDisarmMask = 0x00020000;
        const uint WiFiWpsEnableMask = 0x00400000;
        const uint NotConnectPrimaryServerFirstEthMask = 0x00040000;
        const uint NotConnectPrimaryServerFirstWifiMask = 0x00080000;
        const uint EmbeddedHttpServerMask = 0x00100000;
        const uint DualPathMask = 0x00001000;

        public bool IsCyclicTestsSendToServer
        {
            // Example: Value 0x0C gives 0x0C & 0x08 = 0x08, which reads true. Setting false then
            // computes 0x0C & ~0x08 = 0x04, which leaves the events-to-server bit set.
            get => (Value & CyclicTestsSendToServerMask) != 0;
            set => Value = value ? Value | CyclicTestsSendToServerMask : Value & ~CyclicTestsSendToServerMask;
        }

        public bool IsEventsSentToServer
        {
            get => (Value & EventsSentToServerMask) != 0;
            set => Value = value ? Value | EventsSentToServerMask : Value & ~EventsSentToServerMask;
        }

        public bool IsEventsSentToUser
        {
            get => (Value & EventsSentToUserMask) != 0;
            set => Value = value ? Value | EventsSentToUserMask : Value & ~EventsSentToUserMask;
        }

        public bool IsCommandAnswers
        {
            get => (Value & CommandAnswersMask) != 0;
            set => Value = value ? Value | CommandAnswersMask : Value & ~CommandAnswersMask;
        }

        /// <summary>
        /// The Gprs, Eth and Wifi variants of this flag sit on separate bits 7, 18 and 19, so each
        /// transport is set independently.
        /// </summary>
        public bool IsNotConnectPrimaryServerFirstGprs
        {
            get => (Value & NotConnectPrimaryServerFirstGprsMask) != 0;
            set => Value = value ? Value | NotConnectPrimaryServerFirstGprsMask : Value & ~NotConnectPrimaryServerFirstGprsMask;
        }
        
        public bool IsNotConnectPrimaryServerFirstEth
        {
            get => (Value & NotConnectPrimaryServerFirstEthMask) != 0;
            set => Value = value ? Value | NotConnectPrimaryServerFirstEthMask : Value & ~NotConnectPrimaryServerFirstEthMask;
        }
        
        public bool IsNotConnectPrimaryServerFirstWifi
        {
            get => (Value & NotConnectPrimaryServerFirstWifiMask) != 0;
            set => Value = value ? Value | NotConnectPrimaryServerFirstWifiMask : Value & ~NotConnectPrimaryServerFirstWifiMask;
        }

        public bool IsSendSMSImmediately
        {
            get => (Value & SendSmsImmediatelyMask) != 0;
            set => Value = value ? Value | SendSmsImmediatelyMask : Value & ~SendSmsImmediatelyMask;
        }

        public bool IsDualSimEnable
        {
            get => (Value & DualSimEnableMask) != 0;
            set => Value = value ? Value | DualSimEnableMask : Value & ~DualSimEnableMask;
        }

        public bool FlushSmsFifoOnDisarm
        {
            get => (Value & FlushSmsFifoOnDisarmMask) != 0;
            set => Value = value ? Value | FlushSmsFifoOnDisarmMask : Value & ~FlushSmsFifoOnDisarmMask;
        }

        public bool WiFiWpsEnable
        {
            get => (Value & WiFiWpsEnableMask) != 0;
            set => Value = value ? Value | WiFiWpsEnableMask : Value & ~WiFiWpsEnableMask;
        }

        public bool IsEmbeddedHttpServer
        {
            get => (Value & EmbeddedHttpServerMask) != 0;
            set => Value = value ? Value | EmbeddedHttpServerMask : Value & ~EmbeddedHttpServerMask;
        }

        public bool IsDualPath
        {
            get => (Value & DualPathMask) != 0;
            set => Value = value ? Value | DualPathMask : Value & ~DualPathMask;
        }
        
        /// <summary>
        /// The base receives index 0, and Value is cleared explicitly so that every flag starts
        /// false.
        /// </summary>
        public CpxGlobalOptions()
            : base(0)
        {
            Value = 0;
        }
    }
}
