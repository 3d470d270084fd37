/*
 * Decodes the SMS delivery notification table. The table starts with a byte-reversed 16-bit group
 * count and a table of 32-bit offsets. At each offset there is a 16-bit pair count followed by
 * pairs of 16-bit phone-number and message indexes. Deserialize bounds every count and offset by
 * the bytes actually read. Serialize rebuilds the same layout, computing each offset from the
 * sizes of the groups before it.
 */
using System;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils.BinaryReadersWriters;
using NLog;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventSmsNotificationsDtaParam : DtaParamInPoolData
    {
        public IList<TransmitterEventSmsNotifications> Notifications { get; set; }

        public TransmitterEventSmsNotificationsDtaParam(int length)
            : base((int) TransmitterDtaParams.SmsDeliveryNotifications, length)
        {
            Notifications = new List<TransmitterEventSmsNotifications>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            Notifications.Clear();

            var bytes = reader.ReadBytes(Length);
            // The bytes are reversed before BitConverter so that the stored big-endian count
            // decodes in host order on a little-endian machine. Fewer than two bytes gives no
            // groups.
            var numberOfStructs = bytes.Length >= 2 ? BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0) : 0;
            // The offset table can hold at most (Length - 2) / 4 entries, which caps any count
            // larger than the data.
            var maxStructs = Math.Max(0, (bytes.Length - 2) / 4);
            var addressesOfStructs = new List<int>();

            for (var i = 0; i < numberOfStructs && i < maxStructs; i++)
            {
                addressesOfStructs.Add(BitConverter.ToInt32(bytes.Skip(2 + i * 4).Take(4).Reverse().ToArray(), 0));
            }

            foreach (var address in addressesOfStructs)
            {
                // Offsets outside the buffer are skipped rather than read, so that group does not
                // appear in Notifications.
                if (address < 0 || address > bytes.Length - 2)
                    continue;

                // Caps the pair count by the bytes that remain. For a 20-byte buffer and an offset
                // of 10, (20 - 10 - 2) / 4 gives 2 pairs.
                var availableNotifications = (bytes.Length - address - 2) / 4;
                var notification = new TransmitterEventSmsNotifications();
                using (var memoryStream = new MemoryStream(bytes, address, bytes.Length - address))
                using (var reader2 = new BinaryReaderBigEndian(memoryStream))
                {
                    var numberOfNotifications = reader2.ReadInt16();
                    for (var i = 0; i < numberOfNotifications && i < availableNotifications; i++)
                    {
                        var phoneNumberIndex = reader2.ReadInt16();
                        var messageIndex = reader2.ReadInt16();

                        notification.Notifications.Add(
                            new TransmitterEventSmsNotification
                            {
                                PhoneNumberIndex = phoneNumberIndex,
                                MessageIndex = messageIndex
                            }
                            );
                    }
                }

                Notifications.Add(notification);
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write((short) Notifications.Count);

            // The first group starts right after the count and the offset table. For example, two
            // groups holding 1 and 3 pairs get offsets 10 and 16.
            var initialSizeOfData = 2 + Notifications.Count * 4;

            foreach (var item in Notifications)
            {
                writer.Write(initialSizeOfData);

                initialSizeOfData += 2 + item.Notifications.Count * 4;
            }

            foreach (var item in Notifications)
            {
                writer.Write((short)item.Notifications.Count);

                foreach (var notification in item.Notifications)
                {
                    writer.Write(notification.PhoneNumberIndex);

                    writer.Write(notification.MessageIndex);
                }
            }
        }
    }
}
