/*
 * A byte parameter built with number 4 that packs on/off options into bits 0 to 4 of its byte.
 * Each option is exposed as a bool property that tests or toggles its mask.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterRs232Options : ByteParam
    {
        public const byte DisableDataReceivingMask = 1 << 0;
        public const byte DisableDataSendingMask = 1 << 1;
        public const byte Rs232BufferFlushingAfterReceivingAsciiCharacterMask = 1 << 2;
        public const byte DontRetransmitTestMessageToServerMask = 1 << 3;
        public const byte HalfDuplexModeMask = 1 << 4;

        public bool IsDisableDataReceiving
        {
            get => (Value & DisableDataReceivingMask) != 0;
            set => Value = (byte)(value ? Value | DisableDataReceivingMask : Value & ~DisableDataReceivingMask);
        }
        public bool IsDisableDataSending
        {
            get => (Value & DisableDataSendingMask) != 0;
            set => Value = (byte)(value ? Value | DisableDataSendingMask : Value & ~DisableDataSendingMask);
        }
        /// <summary>
        /// The byte is promoted to int for | and &amp;, and ~mask sets every higher bit, so the
        /// result must be cast back to byte. For example, Value 0b0001_0011 with IsHalfDuplexMode
        /// set to false becomes 0b0000_0011, and set to true it stays 0b0001_0011.
        /// </summary>
        public bool IsHalfDuplexMode
        {
            get => (Value & HalfDuplexModeMask) != 0;
            set => Value = (byte)(value ? Value | HalfDuplexModeMask : Value & ~HalfDuplexModeMask);
        }
        public bool IsRetransmitTestMessageToServer
        {
            get => (Value & DontRetransmitTestMessageToServerMask) != 0;
            set => Value = (byte)(value ? Value | DontRetransmitTestMessageToServerMask : Value & ~DontRetransmitTestMessageToServerMask);
        }
        public bool IsRs232BufferFlushingAfterReceivingAsciiCharacter
        {
            get => (Value & Rs232BufferFlushingAfterReceivingAsciiCharacterMask) != 0;
            set => Value = (byte)(value ? Value | Rs232BufferFlushingAfterReceivingAsciiCharacterMask : Value & ~Rs232BufferFlushingAfterReceivingAsciiCharacterMask);
        }

        public TransmitterRs232Options() : base(4)
        {
        }
    }
}
