using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using OsmServerStandIn;
using PanelStandIn;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Services;
using Xunit;

namespace Core.Tests
{
    // These set the process's application data folder, so they run one after another.
    [Collection("Application data")]
    public class ServersTests
    {
        internal static int FreePort()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        internal static MemoryMapService MemoryMap() => new MemoryMapService(new BinarySerializeService(), new CryptographyService(), new CrcService());

        internal static IDevice Blank() => new DeviceService(null, null, null, null)
            .DeserializeDevice(DeviceType.CPX230NWB, new string(Array.ConvertAll(Assets.blank_cpx230nwb, b => (char)b)));

        /// <summary>Settings kept in a folder of the test's own (Settings.set lies under the application data folder).</summary>
        internal static AppConfigurationDesktopService Settings()
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Directory.CreateTempSubdirectory().FullName);
            return new AppConfigurationDesktopService(new FileDesktopService(), new JsonSerializeService());
        }

        /// <summary>The program's remote-server connection, its saved connection pointing at a server stand-in on this machine.</summary>
        private static OsmConnectionService Osm(OsmServer server, int port, out AppConfigurationDesktopService settings)
        {
            settings = Settings();
            var config = (AppConfigurationDesktop)settings.GetConfiguration();
            var connection = new OsmConnection { IP = "127.0.0.1", Port = port.ToString(), AnalyzerName = "tester" };
            config.OsmConnections.Add(connection);
            config.ConnectionId = connection.Id;
            config.ConnectionType = ConnectionType.OsmServer;
            settings.SetOsmSerial(server.SerialNumber);
            settings.SetOsmDeviceCode("1234");
            settings.SetOsmDeviceType(OsmDeviceType.CP);
            var crypto = new CryptographyService();
            var memoryMap = MemoryMap();
            var deviceService = new DeviceService(null, memoryMap, new BinarySerializeService(), null);
            var snap = new SnapService(new CrcService(), deviceService, memoryMap, new BinarySerializeService(), crypto, new ParserService(), null, new FirmwareService());
            return new OsmConnectionService(deviceService, memoryMap, new WirelessDeviceService(null), new UserService(null, new CrcService(), crypto),
                crypto, settings, snap, null, new FirmwareService());
        }

        private static ConnectionFeedbackModel Feedback(Func<Task<string>> askPassword = null) => new ConnectionFeedbackModel
        {
            UpdateStepNumber = _ => { }, ChangeProgressValue = _ => { }, UpdateDeviceSteps = _ => { }, IsWritingConfiguration = _ => { }, GetOsmPassword = askPassword,
        };

        [Fact]
        public void RemoteServerSignsInWithThePasswordAndReadsThePanelConfiguration()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            panel.Modules.Add((byte)DeviceModule.RADIO_868);
            var communicator = new Communicator(panel);
            var blank = Blank();
            communicator.Configuration.AddRange(MemoryMap().Serialize(blank.Config));
            var port = FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "1234") { Password = "secret" };
            var osm = Osm(server, port, out var settings);
            settings.SetOsmPassword("wrong");
            var asked = 0;
            var input = new ReadMemoryInputModel { Token = CancellationToken.None, ServiceCode = "1234", ConnectionFeedback = Feedback(() => { asked++; return Task.FromResult<string>(null); }) };

            Assert.Throws<WrongOsmPaswordException>(() => osm.ReadConfiguration(input));
            Assert.Equal(1, asked);

            settings.SetOsmPassword("secret");
            var device = osm.ReadConfiguration(input);

            Assert.Equal(DeviceType.CPX230NWB, device.Type);
            Assert.Equal(0x00A1B2C3u, device.SerialNumber);
            // The configuration is the panel's, with the type word of the detected model.
            Assert.Equal(blank.Config, device.Config);
        }

        [Fact]
        public void RemoteServerWritesTheConfigurationThatIsReadBack()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            var communicator = new Communicator(panel);
            var port = FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "1234");
            var osm = Osm(server, port, out _);
            var blank = Blank();
            blank.SerialNumber = panel.SerialNumber;

            osm.WriteConfiguration(new WriteMemoryInputModel { Token = CancellationToken.None, ServiceCode = "1234", Device = blank, ConfigurationReReadSkip = true, ConnectionFeedback = Feedback() });
            var device = osm.ReadConfiguration(new ReadMemoryInputModel { Token = CancellationToken.None, ServiceCode = "1234", ConnectionFeedback = Feedback() });

            Assert.Equal(1, communicator.ConfigurationsCompleted);
            Assert.Equal(blank.Config, device.Config);
        }

        [Fact]
        public void RemoteServerTakesFirmwareOnlyWithTheUpdateCode()
        {
            var communicator = new Communicator(new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678")) { FirmwareUnlockCode = "4321" };
            var port = FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "1234");
            var osm = Osm(server, port, out _);
            var feedback = Feedback();
            feedback.CheckFirmwareVersion = (version, device) => Task.FromResult(true);
            var image = Enumerable.Range(0, 3000).Select(i => (byte)(i * 7)).ToArray();
            var input = new FirmwareUpdateInputModel { Token = CancellationToken.None, FirmwareData = image, FirmwareCode = "1111", ConnectionFeedback = feedback };

            Assert.True(Assert.Throws<FirmwareUpdateException>(() => osm.UpdateFirmware(input)).IsWrongCode);
            Assert.Empty(communicator.Firmware);

            input.FirmwareCode = "4321";
            osm.UpdateFirmware(input);

            Assert.Equal(image, communicator.Firmware);
            Assert.Equal(1, communicator.FirmwaresCompleted);
        }

        [Fact]
        public void RemoteServerReadsTheEventHistoryNewestPageFirst()
        {
            // Event pages of 1024 bytes (event list version 1) at 0x11000-0x11800; the page being written is page 0.
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678", memorySize: 0x12000);
            panel.Info[(int)DeviceInfo.ScmdIdEfifoBegin] = "00011000";
            panel.Info[(int)DeviceInfo.ScmdIdEfifoEnd] = "00011800";
            // Page mark, sequence number 7 and its complement, then no events.
            Array.Clear(panel.Memory, 0x11000, 1024);
            new byte[] { 0xAA, 0x55, 0x55, 0xAA, 7, 0, 0, 0, 0xF8, 0xFF, 0xFF, 0xFF }.CopyTo(panel.Memory, 0x11000);
            var port = FreePort();
            using var server = new OsmServer(new Communicator(panel), port, "cp", "10597059", "1234");
            var osm = Osm(server, port, out _);
            var sectors = new System.Collections.Generic.List<GaltaLio.Domain.History.HistoryLogicalSector>();

            GaltaLio.Domain.History.HistoryInfo info = null;

            osm.ReadEventsHistory(new ReadHistoryInputModel { Token = CancellationToken.None, ConnectionFeedback = Feedback(), OnHistoryInfoReceived = i => info = i, OnHistorySectorReceived = s => { sectors.Add(s); return true; } });

            // The page before it (the ring's last) holds no page mark, so the read stops there.
            Assert.Equal(panel.Memory.Skip(0x11000).Take(1024), Assert.Single(sectors).RawData);
            Assert.NotNull(info);
        }
    }
}
