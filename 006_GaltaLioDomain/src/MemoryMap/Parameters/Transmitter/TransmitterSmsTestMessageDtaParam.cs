/*
 * Decodes the SmsTestMessage pool entry, which is a byte-reversed 16-bit count followed by 4-byte
 * pairs of phone-number and message indexes. Deserialize bounds the count by the bytes read.
 * Serialize writes the count and the pairs, then pads with 0xFF to a whole number of DtaParam
 * lengths.
 */
using System;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmsTestMessageDtaParam : DtaParamInPoolData
    {
        public IList<TransmitterEventSmsNotification> Messages { get; set; }

        public int MessagesCount
        {
            get { return Messages.Count; }
        }

        public TransmitterSmsTestMessageDtaParam(int length)
            : base((int)TransmitterDtaParams.SmsTestMessage, length)
        {
            Messages = new List<TransmitterEventSmsNotification>();
        }

        /// <summary>
        /// Gives the byte offset of a 16-bit field, counting the count word as field 0 of pair 0.
        /// For example, the message index of pair 1 sits at 2 * 2 + 1 * 4 = 8.
        /// </summary>
        private int DataAddress(int messageIndex, int indexInStructure)
        {
            return indexInStructure*2 + messageIndex*4;
        }

        public override void Deserialize(BinaryReader reader)
        {
            Messages.Clear();

            var bytes = reader.ReadBytes(Length);
            var numberOfStructs = bytes.Length >= 2 ? BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0) : 0;
            // A count of zero returns at once, and a negative count leaves the loop below empty.
            if (numberOfStructs == 0)
                return;

            var maxStructs = Math.Max(0, (bytes.Length - 2) / 4);
            for (var i = 0; i < numberOfStructs && i < maxStructs; i++)
            {
                var phoneNumberIndex = BitConverter.ToInt16(bytes.Skip(DataAddress(i, 1)).Take(2).Reverse().ToArray(), 0);
                var messageIndex = BitConverter.ToInt16(bytes.Skip(DataAddress(i, 2)).Take(2).Reverse().ToArray(), 0);

                Messages.Add(new TransmitterEventSmsNotification { PhoneNumberIndex = phoneNumberIndex, MessageIndex = messageIndex });
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            var totalMessageLength = 2 + MessagesCount * 4;
            var paramLength = new DtaParam(0).Length;

            // Rounds up to the DtaParam length, which the indexed constructor sets to 4. For
            // example, three messages need 14 bytes, which round up to 16, so two 0xFF pad bytes
            // are added.
            var lenWithoutReminder = (totalMessageLength / paramLength + (totalMessageLength % paramLength > 0 ? 1 : 0)) * paramLength;

            writer.Write((short)MessagesCount);

            foreach (var message in Messages)
            {
                writer.Write(message.PhoneNumberIndex);
                writer.Write(message.MessageIndex);
            }

            for (; totalMessageLength < lenWithoutReminder; totalMessageLength++ )
                writer.Write((byte)0xff);
        }
    }
}
