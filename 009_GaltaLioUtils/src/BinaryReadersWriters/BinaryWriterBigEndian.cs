using System;
using System.IO;

namespace GaltaLio.Utils.BinaryReadersWriters
{
    /// <summary>
    /// Writes numbers most significant byte first; strings as in BinaryWriterString.
    /// </summary>
    public class BinaryWriterBigEndian : BinaryWriterString
    {
        public BinaryWriterBigEndian(Stream output, bool stringWithZero = false) : base(output, stringWithZero)
        {
        }

        private void WriteReversed(byte[] bytes)
        {
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(bytes);
            }
            Write(bytes);
        }

        public override void Write(short value) => WriteReversed(BitConverter.GetBytes(value));

        public override void Write(ushort value) => WriteReversed(BitConverter.GetBytes(value));

        public override void Write(int value) => WriteReversed(BitConverter.GetBytes(value));

        public override void Write(uint value) => WriteReversed(BitConverter.GetBytes(value));

        public override void Write(long value) => WriteReversed(BitConverter.GetBytes(value));

        public override void Write(ulong value) => WriteReversed(BitConverter.GetBytes(value));
    }
}
