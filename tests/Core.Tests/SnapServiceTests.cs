using System.Threading;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Services;
using PanelStandIn;
using Xunit;

namespace Core.Tests
{
    public class SnapServiceTests
    {
        [Fact]
        public void ConnectsToPanelReadsItsTypeAndRefusesWrongCode()
        {
            // CPX230NWB: family 6 with the ISM module, platform C, 2 partitions, 3 outputs, 14 inputs.
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            var snap = new SnapService(new CrcService(), new DeviceService(null, null, new BinarySerializeService(), null), null,
                new BinarySerializeService(), new CryptographyService(), new ParserService(), null, new FirmwareService());

            snap.OpenConnection(panel, CancellationToken.None, new ConnectionFeedbackModel { ReceivedMessageFromDevice = () => { } });
            snap.SetProgrammingModeRequest();

            Assert.True(panel.ProgrammingMode);
            Assert.Equal(DeviceType.CPX230NWB, snap.GetDeviceType());
            Assert.Equal("00A1B2C3", snap.GetDeviceInfo(DeviceInfo.ScmdIdSerial));
            Assert.Equal(AuthorizationType.None, snap.CheckCode("0000"));
            Assert.Equal(AuthorizationType.Installer, snap.CheckCode("5678"));
        }

        // The panel's basic info gives its hardware version from the board version and its firmware version from the firmware word.
        [Fact]
        public void BasicInfoGivesTheBoardAndFirmwareVersions()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            panel.Info[(int)DeviceInfo.ScmdIdBoardVer] = "00020185";
            var snap = new SnapService(new CrcService(), new DeviceService(null, null, new BinarySerializeService(), null), null,
                new BinarySerializeService(), new CryptographyService(), new ParserService(), null, new FirmwareService());
            snap.OpenConnection(panel, CancellationToken.None, new ConnectionFeedbackModel { ReceivedMessageFromDevice = () => { } });

            var info = snap.GetDeviceBasicInfo();

            Assert.Equal("2.1.5", info.HardwareVersion);
            Assert.Equal("1.0.0", info.FirmwareVersion);
        }
    }
}
