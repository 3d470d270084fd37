using GaltaLio.Cryptography;
using Xunit;

namespace Core.Tests
{
    public class CryptographyTests
    {
        // Worked out by hand from TEA (32 rounds, delta 0x9E3779B9, words little-endian).
        [Fact]
        public void TeaBlockMatchesKnownVectors()
        {
            Assert.Equal(Hex("0a3aea4140a9ba94"), BlockCipher.ECB.Encrypt(new byte[8], new byte[16]));
            var key = new byte[16];
            for (var i = 0; i < 16; i++) key[i] = (byte)i;
            Assert.Equal(Hex("1cb7e6a1517ef5fc"), BlockCipher.ECB.Encrypt(new byte[] { 1, 2, 3, 4, 5, 6, 7, 8 }, key));
        }

        // Key = first 16 bytes of SHA-1("1234"); 8-bit CFB with a zero IV.
        [Fact]
        public void TeaWithCodeEncryptsCfbAndDecryptsBack()
        {
            Assert.Equal(Hex("7110eda4d09e062aa5e4a390b0a572ac"), TEA.CreateKey("1234"));
            var sender = new TEA { Key = "1234" };
            var receiver = new TEA { Key = "1234" };
            var cipher = sender.Encrypt(new byte[] { (byte)'A', (byte)'B', (byte)'C' });
            Assert.Equal(Hex("2ee049"), cipher);
            Assert.Equal("ABC", System.Text.Encoding.ASCII.GetString(receiver.Decrypt(cipher)));
        }

        [Fact]
        public void TeaWithoutCodePassesDataThrough()
        {
            var tea = new TEA { Key = "" };
            Assert.Equal(new byte[] { 9, 8 }, tea.Encrypt(new byte[] { 9, 8 }));
        }

        private static byte[] Hex(string hex) => System.Convert.FromHexString(hex);
    }
}
