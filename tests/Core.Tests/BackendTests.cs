using System;
using System.Linq;
using BackendStandIn;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Services;
using OsmServerStandIn;
using PanelStandIn;
using Xunit;

namespace Core.Tests
{
    // These set the process's application data folder, so they run one after another.
    [Collection("Application data")]
    public class BackendTests
    {
        // HttpService reads its address once, so the tests share one back end; the command service's address is read per client.
        internal static readonly Backend Server = StartBackend();

        private static Backend StartBackend()
        {
            var backend = new Backend(ServersTests.FreePort());
            Environment.SetEnvironmentVariable("BACKEND_API_URL", backend.Url + "api/");
            Environment.SetEnvironmentVariable("INTEGRATIONS_SERVICES_OSM_COMMAND_SERVICE_URL", backend.Url.TrimEnd('/'));
            return backend;
        }

        [Fact]
        public void CommandServiceWritesAndReadsBackTheConfigurationAndTakesFirmware()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            var communicator = new Communicator(panel);
            Server.Devices["10597059"] = communicator;
            var memoryMap = ServersTests.MemoryMap();
            var crypto = new CryptographyService();
            var deviceService = new DeviceService(null, memoryMap, new BinarySerializeService(), null);
            var ocs = new OcsConnectionService(deviceService, memoryMap, new CrcService(), crypto, new ServiceContext());
            var osmDevice = new OsmDeviceBasicInfo { SerialNumber = "10597059", Type = FamilyType.CP };
            var blank = ServersTests.Blank();
            blank.SerialNumber = panel.SerialNumber;

            ocs.WriteConfiguration(osmDevice, blank, () => "Bearer t", Guid.NewGuid());
            var read = ocs.ReadConfiguration(osmDevice, () => "Bearer t", Guid.NewGuid());
            var firmware = Enumerable.Range(0, 1000).Select(i => (byte)i).ToArray();
            ocs.WriteFirmware(osmDevice, () => "Bearer t", Guid.NewGuid(), firmware, null);

            Assert.Equal(1, communicator.ConfigurationsCompleted);
            Assert.Equal(DeviceType.CPX230NWB, read.Type);
            Assert.Equal(blank.Config, read.Config);
            Assert.Equal(firmware, communicator.Firmware);
        }
    }
}
