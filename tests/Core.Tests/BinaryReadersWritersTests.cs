using System.IO;
using GaltaLio.Utils.BinaryReadersWriters;
using Xunit;

namespace Core.Tests
{
    public class BinaryReadersWritersTests
    {
        [Fact]
        public void BigEndianWritesHighByteFirstAndReadsBack()
        {
            var stream = new MemoryStream();
            using (var writer = new BinaryWriterBigEndian(stream, true))
            {
                writer.Write(0x01020304u);
                writer.Write((short)-2);
                writer.Write("ab");
            }
            byte[] bytes = stream.ToArray();
            Assert.Equal(new byte[] { 1, 2, 3, 4, 0xFF, 0xFE, (byte)'a', (byte)'b', 0 }, bytes);

            using (var reader = new BinaryReaderBigEndian(new MemoryStream(bytes)))
            {
                Assert.Equal(0x01020304u, reader.ReadUInt32());
                Assert.Equal((short)-2, reader.ReadInt16());
                Assert.Equal("ab", reader.ReadString());
            }
        }

        [Fact]
        public void ZeroTerminatedStringsRoundTripLittleEndian()
        {
            var stream = new MemoryStream();
            using (var writer = new BinaryWriterStringWithZero(stream))
            {
                writer.Write(1);
                writer.Write("20.0.0");
                writer.Write("żółw");
            }
            byte[] bytes = stream.ToArray();
            Assert.Equal(new byte[] { 1, 0, 0, 0 }, bytes[..4]);

            using (var reader = new BinaryReaderString(new MemoryStream(bytes)))
            {
                Assert.Equal(1, reader.ReadInt32());
                Assert.Equal("20.0.0", reader.ReadString());
                Assert.Equal("żółw", reader.ReadString());
                Assert.Equal("", reader.ReadString());
            }
        }

        [Fact]
        public void StringWriterWithoutZeroWritesBareText()
        {
            var stream = new MemoryStream();
            using (var writer = new BinaryWriterString(stream))
            {
                writer.Write("1:3");
                writer.Write(",");
            }
            Assert.Equal("1:3,", System.Text.Encoding.UTF8.GetString(stream.ToArray()));
        }
    }
}
