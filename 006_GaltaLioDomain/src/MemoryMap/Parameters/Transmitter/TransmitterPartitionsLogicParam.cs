/*
 * Decodes the PartitionLogic pool entry, which is a byte-reversed 16-bit count, a table of 32-bit
 * offsets and a 10-byte PartitionModel at each offset. Deserialize ignores counts and offsets that
 * do not fit the bytes read, and reads each model through its own reader positioned at its offset.
 * Serialize writes the count, then offsets computed from ModelSize, then the models in the same
 * order.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Utils.BinaryReadersWriters;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterPartitionsLogicParam : DtaParamInPoolData
    {
        public IList<PartitionModel> Partitions { get; set; }

        public TransmitterPartitionsLogicParam(int length) 
            : base((int)TransmitterDtaParams.PartitionLogic, length)
        {
            Partitions = new List<PartitionModel>();
        }

        public override void Deserialize(BinaryReader reader)
        {
            Partitions.Clear();

            var bytes = reader.ReadBytes(Length);
            // Fewer than two bytes gives a count of zero. Reversing the bytes turns the big-endian
            // count into host order for BitConverter.
            var numberOfSchedules = bytes.Length >= 2 ? System.BitConverter.ToInt16(bytes.Take(2).Reverse().ToArray(), 0) : 0;
            var maxSchedules = System.Math.Max(0, (bytes.Length - 2) / 4);
            var addressesOfSchedules = new List<int>();

            for (var i = 0; i < numberOfSchedules && i < maxSchedules; i++)
            {
                addressesOfSchedules.Add(System.BitConverter.ToInt32(bytes.Skip(2 + i * 4).Take(4).Reverse().ToArray(), 0));
            }

            foreach (var address in addressesOfSchedules)
            {
                // An offset is used only if a whole ModelSize record fits after it. In a 30-byte
                // buffer, the highest offset accepted is 20.
                if (address < 0 || address > bytes.Length - PartitionModel.ModelSize)
                    continue;

                using (var ms = new MemoryStream(bytes, address, bytes.Length - address))
                using (var reader2 = new BinaryReaderBigEndian(ms))
                {
                    var schedule = new PartitionModel();
                    schedule.Deserialize(reader2);
                    Partitions.Add(schedule);
                }
            }
        }

        public override void Serialize(BinaryWriter writer)
        {
            writer.Write((short)Partitions.Count);

            // The offsets start right after the header, so two partitions get offsets 10 and 20.
            var initialSizeOfData = 2 + Partitions.Count * 4;

            foreach (var item in Partitions)
            {
                writer.Write(initialSizeOfData);

                initialSizeOfData += PartitionModel.ModelSize;
            }

            foreach (var item in Partitions)
            {
                item.Serialize(writer);
            }
        }

        public class PartitionModel : ISerializable
        {
            /// <summary>
            /// Must match the bytes that Deserialize reads and Serialize writes, which are 2 + 4 +
            /// 4.
            /// </summary>
            public static readonly int ModelSize = 10;

            public short Something1 { get; set; }

            public int Something2 { get; set; }

            /// <summary>
            /// This variable indicates from which input we can arm the partition (the input is indicated by index).
            /// If the index is -1 we cannot arm the partition from any input.
            /// </summary>
            public int ArmingInputNumber { get; set; }

            public void Deserialize(BinaryReader reader)
            {
                Something1 = reader.ReadInt16();
                Something2 = reader.ReadInt32();

                // Only the lowest set bit is kept. A mask of 0x0C gives input 2, and writing that
                // back produces 0x04. A zero mask leaves the value at -1.
                long inputsMask = reader.ReadInt32();
                ArmingInputNumber = -1;
                int inputIndex = 0;
                long mask = 1;
                while (inputIndex < 32)
                {
                    if ((inputsMask & mask) != 0)
                    {
                        ArmingInputNumber = inputIndex;
                        return;
                    }

                    ++inputIndex;
                    mask <<= 1;
                }
            }

            public void Serialize(BinaryWriter writer)
            {
                writer.Write(Something1);
                writer.Write(Something2);
                // -1 is stored as an empty mask, so it reads back as -1.
                if (ArmingInputNumber == -1)
                {
                    writer.Write(0);
                }
                else
                {
                    // Builds 1 << ArmingInputNumber by repeated shifting, so input 3 writes 8.
                    int mask = 1;
                    for (int i = 0; i < ArmingInputNumber; ++i)
                    {
                        mask <<= 1;
                    }

                    writer.Write(mask);
                }
            }
        }
    }
}
