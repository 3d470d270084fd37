using System;
using System.IO;

namespace GaltaLio.Utils.BinaryReadersWriters
{
    /// <summary>
    /// Reads numbers most significant byte first; strings as in BinaryReaderString.
    /// </summary>
    public class BinaryReaderBigEndian : BinaryReaderString
    {
        public BinaryReaderBigEndian(Stream input) : base(input)
        {
        }

        private byte[] ReadReversed(int count)
        {
            var bytes = ReadBytes(count);
            if (bytes.Length < count)
            {
                throw new EndOfStreamException();
            }
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(bytes);
            }
            return bytes;
        }

        public override short ReadInt16() => BitConverter.ToInt16(ReadReversed(2), 0);

        public override ushort ReadUInt16() => BitConverter.ToUInt16(ReadReversed(2), 0);

        public override int ReadInt32() => BitConverter.ToInt32(ReadReversed(4), 0);

        public override uint ReadUInt32() => BitConverter.ToUInt32(ReadReversed(4), 0);

        public override long ReadInt64() => BitConverter.ToInt64(ReadReversed(8), 0);

        public override ulong ReadUInt64() => BitConverter.ToUInt64(ReadReversed(8), 0);
    }
}
