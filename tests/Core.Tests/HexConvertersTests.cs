using GaltaLio.Utils;
using Xunit;

namespace Core.Tests
{
    public class HexConvertersTests
    {
        [Fact]
        public void SnapHexTextRoundTrips()
        {
            byte[] frame = { 0x54, 0x50, 0x3A, 0x00, 0xFF };
            string hex = frame.ToHexString();
            Assert.Equal("54503A00FF", hex);
            Assert.Equal(frame, ("0x" + hex).HexToByteArray(omit0x: true));
        }

        [Fact]
        public void EncryptionKeyTypedInLowerCaseHexIsAccepted()
        {
            Assert.True(Converters.IsCorrectHexUtf8String("6b6579", 32));
            Assert.True(Converters.IsCorrectHexUtf8String("6B6579", 32));
        }
    }
}
