/*
 * Reads and writes a pool slot laid out as an 8-byte header of two Int32 values, allocated size
 * then used size, followed by the used data bytes. Writing also fills the unused rest of the
 * allocation with 0xFF. Equality compares only the Data bytes, not the sizes.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public class DtaParamInPool : ISerializable, IEquatable<DtaParamInPool>
    {
        public static readonly int HeaderSize = 8;

        public int AllocatedBytes { get; set; }
        public int UsedBytes { get; set; }
        public byte[] Data { get; set; } = new byte[0];

        public void Deserialize(BinaryReader reader)
        {
            AllocatedBytes = reader.ReadInt32();
            UsedBytes = reader.ReadInt32();
            // Reads only UsedBytes of data, so the reader stops before any unused allocated space.
            Data = UsedBytes == 0 ? new byte[0] : reader.ReadBytes(UsedBytes);
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(AllocatedBytes);
            writer.Write(UsedBytes);
            if (Data != null)
            {
                // Written as Deserialize reads it, so a saved pool reads back the same.
                writer.Write(Data);
            }
            // Example: AllocatedBytes 16, UsedBytes 10 and 10 data bytes write 8 + 10 + 6 = 24
            // bytes. When UsedBytes is not below AllocatedBytes, no padding is written.
            int bytesToWrite = AllocatedBytes - UsedBytes;
            if (bytesToWrite > 0)
            {
                byte[] emptyData = Enumerable.Repeat((byte)0xff, bytesToWrite).ToArray();
                writer.Write(emptyData);
            }
        }

        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append($"{AllocatedBytes}, {UsedBytes} [");
            foreach (var b in Data)
            {
                sb.Append($"{b}, ");
            }
            return sb.ToString();
        }

        public override bool Equals(object obj) => Equals(obj as DtaParamInPool);

        public bool Equals(DtaParamInPool other)
        {
            if (other == null) return false;

            byte[] d1 = Data;
            byte[] d2 = other.Data;

            if (d1.Length != d2.Length) return false;

            for (int i = 0; i < d1.Length; i++)
            {
                if (d1[i] != d2[i]) return false;
            }

            return true;
        }

        public override int GetHashCode() => base.GetHashCode();
    }
}
