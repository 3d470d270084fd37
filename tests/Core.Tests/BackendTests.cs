using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using BackendStandIn;
using BrabeTia.Desktop.Services;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Services;
using GaltaLio.Services.HttpService;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using OsmServerStandIn;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Services;
using VALNOTEC.Config.Two.Desktop.Services.UpdateService;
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
        public async Task ReportIssueIsPostedWithTheLogAndTheChosenFile()
        {
            ServersTests.Settings();
            var logger = new LoggerDesktopService();
            logger.Prepare();
            NLog.LogManager.GetLogger("Report").Info("before the report");
            var file = Path.Combine(Path.GetDirectoryName(logger.GetLoggerFilePath()), "notes.txt");
            File.WriteAllText(file, "panel beeps");
            var report = new ReportIssueViewModel(null, new FileDesktopService(), new HttpService(), logger, new DataContext(), null)
            {
                Message = "It stopped", EmailAddress = "user@example.com", AttachmentPath = file,
            };
            var result = Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate<object, bool?>(report, null);

            report.SendEmailsCommand();

            Assert.True(await result);
            var posted = Server.Reports.Single(r => r.Message == "It stopped");
            Assert.Equal("user@example.com", posted.Sender);
            Assert.Equal("panel beeps", System.Text.Encoding.UTF8.GetString(posted.Attachments[file]));
            Assert.True(posted.Attachments.ContainsKey(logger.GetLoggerFilePath()));
        }

        [Fact]
        public async Task UpdateCheckFindsTheNewerVersionAndDownloadsIt()
        {
            var settings = ServersTests.Settings();
            var application = new ApplicationDesktopService();
            var current = application.GetVerion().Split('.');
            var newer = Server.Publish($"{int.Parse(current[0]) + 1}.0.0.0", "setup.msi", new byte[] { 1, 2, 3, 4 });
            string saved = null;
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            using var token = messenger.Subscribe<UpdateApplicationMessage>(m => saved = m.FileName, MvxReference.Strong);
            var update = new UpdateDesktopService(new HttpService(), application, settings, new FileDesktopService(), messenger);

            Assert.True(update.IsNewerVersionAvailable(false));
            Assert.Equal(newer.Number, update.GetAvaliableVersion());
            Assert.True(await update.Update());
            Assert.Equal(newer.Data, File.ReadAllBytes(saved));
            Assert.Equal("setup.msi", Path.GetFileName(saved));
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
