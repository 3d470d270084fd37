/*
 * Decodes the WiredOutputActivePhoneNumbers pool entry, which is a byte-reversed 16-bit count, a
 * table of 32-bit offsets and, at each offset, a PhoneNumberOptions record. Each record has four
 * header bytes followed by Count output ids. Deserialize skips offsets that leave no room for the
 * header and reads each record through its own reader positioned at that offset. Serialize writes
 * the count, then the offsets, then the records, one pass each.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Utils.BinaryReadersWriters;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterWiredOutputActivePhoneNumbers : DtaParamInPoolData
    {
        public IList<PhoneNumberOptions> PhoneNumbers { get; }

        public TransmitterWiredOutputActivePhoneNumbers(int length)
            : base((int) TransmitterDtaParams.WiredOutputActivePhoneNumbers, length)
        {
            PhoneNumbers = new List<PhoneNumberOptions>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            PhoneNumbers.Clear();

            var bytes = reader.ReadBytes(Length);
            var numberOfStructs = bytes.Length >= 2 ? System.BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0) : 0;
            // The offset table can hold at most (Length - 2) / 4 entries, so a count larger than
            // the data is capped.
            var maxStructs = System.Math.Max(0, (bytes.Length - 2) / 4);
            var addressesOfStructs = new List<int>();

            for (var i = 0; i < numberOfStructs && i < maxStructs; i++)
            {
                addressesOfStructs.Add(System.BitConverter.ToInt32(bytes.Skip(2 + i * 4).Take(4).Reverse().ToArray(), 0));
            }

            foreach (var address in addressesOfStructs)
            {
                // The four header bytes must fit after the offset. In a 24-byte buffer, offsets up
                // to 20 are accepted.
                if (address < 0 || address > bytes.Length - 4)
                    continue;

                using (var ms = new MemoryStream(bytes, address, bytes.Length - address))
                using (var reader2 = new BinaryReaderString(ms))
                {
                    var option = new PhoneNumberOptions();
                    option.Deserialize(reader2);
                    PhoneNumbers.Add(option);
                }
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write((short)PhoneNumbers.Count);

            // The first record begins right after the count and the offset table, so two records
            // give a first offset of 10.
            var initialSizeOfData = 2 + PhoneNumbers.Count * 4;

            foreach (var item in PhoneNumbers)
            {
                writer.Write(initialSizeOfData);

                // Offsets advance by the written size of each entry: four header bytes plus
                // Count output ids.
                initialSizeOfData += 4 + item.Count;
            }

            foreach (var item in PhoneNumbers)
            {
                item.Serialize(writer);
            }
        }

        /// <summary>
        /// One record holds the Something1, Count, Something3 and Something4 bytes, followed by
        /// Count output id bytes.
        /// </summary>
        public class PhoneNumberOptions
        {
            public static readonly int PhoneNumberBinarySize = 5;

            public byte Something1 { get; set; }
            public byte Count { get; set; }
            public byte Something3 { get; set; }
            public byte Something4 { get; set; }
            public List<byte> OutputIds { get; set; }

            public void Deserialize(BinaryReader reader)
            {
                Something1 = reader.ReadByte();
                Count = reader.ReadByte();
                Something3 = reader.ReadByte();
                Something4 = reader.ReadByte();
                OutputIds = new List<byte>();
                for (var i = 0; i < Count; i++)
                {
                    OutputIds.Add(reader.ReadByte());
                }
            }

            /// <summary>
            /// Count, not OutputIds.Count, decides how many ids are written. The two must be kept
            /// in step, or the offsets computed by the outer Serialize will not match the bytes
            /// written.
            /// </summary>
            public void Serialize(BinaryWriter writer)
            {
                writer.Write(Something1);
                writer.Write(Count);
                writer.Write(Something3);
                writer.Write(Something4);
                for (var i = 0; i < Count; i++)
                {
                    writer.Write(OutputIds[i]);
                }
            }
        }
    }
}
