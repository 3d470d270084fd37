/*
 * Represents one monitoring event as an 8-byte binary record: type, number, priority, an Options
 * bit field, duplicates, an SMS text index and a 16-bit SMS number. The Is... properties are views
 * over single bits of Options, so setting one rewrites Options and reading one tests it. Serialize
 * and Deserialize must keep the same field order.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.MonitoringEvent
{
    public class CpxMonitoringEvent : ISerializable, IEquatable<CpxMonitoringEvent> 
    {
        /// <summary>
        /// Masks into Options are 1, 2, 4, 8 and 64. Bits 16, 32 and 128 have no property, but they
        /// are kept in Options through copying, serialization and Signature.
        /// </summary>
        private readonly byte GrpsMask = 1;
        private readonly byte IsSmsMask = 2;
        private readonly byte EthernetMask = 4;
        private readonly byte WifiMask = 8;
        private readonly byte UserSmsMask = 64;

        public MonitoringEventType EventType  { get; set; }
        public byte Number { get; set; }

        public byte Priority { get; set; }
        public byte Options { get; set; }
        public byte Duplicates { get; set; }
        public byte SmsTextIndex { get; set; }
        public ushort SmsNumber { get; set; }
        public bool IsGprs
        {
            get
            {
                return ((Options & GrpsMask) != 0);
            }
            set
            {
                // Setting true ORs the mask in, and setting false ANDs with its complement: with
                // Options 0x05, IsGprs = false leaves 0x04 and the other bits untouched.
                Options = (byte)(value ? (Options | GrpsMask) : (Options & ~GrpsMask));
            }
        }

        public bool IsSms
        {
            get
            {
                return ((Options & IsSmsMask) != 0);
            }
            set
            {
                Options = (byte)(value ? (Options | IsSmsMask) : (Options & ~IsSmsMask));
            }
        }
        public bool IsEthernet
        {
            get
            {
                return ((Options & EthernetMask) != 0);
            }
            set
            {
                Options = (byte)(value ? (Options | EthernetMask) : (Options & ~EthernetMask));
            }
        }
        public bool IsWifi
        {
            get
            {
                return ((Options & WifiMask) != 0);
            }
            set
            {
                Options = (byte)(value ? (Options | WifiMask) : (Options & ~WifiMask));
            }
        }
        public bool IsUserSms
        {
            get
            {
                return ((Options & UserSmsMask) != 0);
            }
            set
            {
                Options = (byte)(value ? (Options | UserSmsMask) : (Options & ~UserSmsMask));
            }
        }

        public CpxMonitoringEvent()
        {
            EventType = MonitoringEventType.InputArm;
            Number = 0;
            Priority = 0;
            // Options is already zero here, so the flag assignments below leave it at zero.
            Options = 0;
            Duplicates = 0;
            SmsTextIndex = 0;
            SmsNumber = 0;
            IsGprs = false;
            IsSms = false;
            IsEthernet = false;
            IsWifi = false;
            IsUserSms = false;
        }

        public CpxMonitoringEvent(CpxMonitoringEvent other)
        {
            EventType = other.EventType;
            Number = other.Number;
            Priority = other.Priority;
            // The flag assignments after Options rewrite bits that Options already holds, so the
            // result equals the source.
            Options = other.Options;
            Duplicates = other.Duplicates;
            SmsTextIndex = other.SmsTextIndex;
            SmsNumber = other.SmsNumber;
            IsGprs = other.IsGprs;
            IsSms = other.IsSms;
            IsEthernet = other.IsEthernet;
            IsWifi = other.IsWifi;
            IsUserSms = other.IsUserSms;
        }

        public void Deserialize(BinaryReader reader)
        {
            // Reads exactly 8 bytes in the order Serialize writes them, with SmsNumber as a
            // little-endian ushort; the type byte is cast straight to MonitoringEventType.
            EventType = (MonitoringEventType)reader.ReadByte();
            Number = reader.ReadByte();
            Priority = reader.ReadByte();
            Options = reader.ReadByte();
            Duplicates = reader.ReadByte();
            SmsTextIndex = reader.ReadByte();
            SmsNumber = reader.ReadUInt16();
        }

        public void Serialize(BinaryWriter writer)
        {
            // Writes six single bytes and then SmsNumber as two little-endian bytes, 8 bytes in
            // all, which matches the default EventSize of CpxMonitoringEvents.
            writer.Write((byte)EventType);
            writer.Write(Number);
            writer.Write(Priority);
            writer.Write(Options);
            writer.Write(Duplicates);
            writer.Write(SmsTextIndex);
            writer.Write(SmsNumber);          
        }

        public override bool Equals(object obj)
        {
            return (Equals(obj as CpxMonitoringEvent));
        }

        public bool Equals(CpxMonitoringEvent other)
        {
            // The flag comparisons repeat the Options check, since each flag is a bit of Options.
            return other != null &&
                EventType == other.EventType && Number == other.Number && Priority == other.Priority && Options == other.Options &&
                Duplicates == other.Duplicates && SmsTextIndex == other.SmsTextIndex && SmsNumber == other.SmsNumber &&
                IsGprs == other.IsGprs && IsSms == other.IsSms && IsEthernet == other.IsEthernet && IsWifi == other.IsWifi && IsUserSms == other.IsUserSms;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
        /// <summary>
        /// Example: Options 0x05, SmsTextIndex 0x0A and SmsNumber 0x0102 give 05.0A.0102.g-e--,
        /// with one letter or dash per flag in the order gprs, sms, ethernet, wifi, user sms.
        /// </summary>
        public string Signature => $"{Options:X2}.{SmsTextIndex:X2}.{SmsNumber:X4}.{(IsGprs ? "g" : "-")}{(IsSms ? "s" : "-")}{(IsEthernet ? "e" : "-")}{(IsWifi ? "w" : "-")}{(IsUserSms ? "u" : "-")}";
        /// <summary>
        /// Packs the type into the high byte and Number into the low byte, so type value 1 with
        /// Number 4 gives 260.
        /// </summary>
        public UInt16 Key => (UInt16)(((int)EventType << 8) + Number);
    }
}
