using GaltaLio.Services;
using Xunit;

namespace Core.Tests
{
    public class CrcServiceTests
    {
        private readonly CrcService _crc = new CrcService();

        [Fact]
        public void Crc8IsTheSnapCrc()
        {
            // 0x01 through eight steps of the reversed x^8+x^5+x^4+1: 8C 46 23 9D C2 61 BC 5E.
            Assert.Equal(0x5E, _crc.GetCrc8(new byte[] { 0x01 }));
            Assert.True(_crc.CheckCrc8(new byte[] { 0x01 }, 0x5E));
        }

        [Fact]
        public void Crc16IsCcittFromZero()
        {
            // One bit shifted up to bit 15 and out once: the polynomial itself.
            Assert.Equal(0x1021, _crc.GetCrc16(new byte[] { 0x01 }));
        }

        [Fact]
        public void Crc32CoversTheGivenSpan()
        {
            // The IEEE 802.3 check value of "123456789".
            var data = System.Text.Encoding.ASCII.GetBytes("xx123456789yy");
            Assert.Equal(0xCBF43926u, _crc.GetCrc32(data, 2, 9));
            Assert.False(_crc.CheckCrc32(data, 0xCBF43926u));
        }
    }
}
