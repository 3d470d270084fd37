using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.IoC;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using OsmServerStandIn;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Services;
using VALNOTEC.Config.Two.Desktop.Services.UpdateService;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.OthersViewModels.InfoViewModels;
using Xunit;

namespace Core.Tests
{
    internal static class BackendFirst
    {
        // HttpService reads the back end's address once, at its first use, and every start runs the update check:
        // the back-end stand-in is up before any test.
        [ModuleInitializer]
        internal static void Start() => _ = BackendTests.Server;
    }

    // The jobs that reach a server, run the way the program joins them.
    [Collection("Process container")]
    public class RemoteJobsTests
    {
        private static T Until<T>(Func<T> value, int seconds = 60)
        {
            var end = DateTime.Now.AddSeconds(seconds);
            T result;
            while (EqualityComparer<T>.Default.Equals(result = value(), default) && DateTime.Now < end)
                Thread.Sleep(50);
            return result;
        }

        /// <summary>The user answers the next code dialog the program shows, field by field as it labels them.</summary>
        private static PasswordDialogViewModel Answer(HeadlessSetup setup, params (string label, object value)[] fields)
        {
            var dialog = Until(() => setup.Shown.OfType<PasswordDialogViewModel>().FirstOrDefault());
            setup.Shown.Remove(dialog);
            foreach (var (label, value) in fields)
                switch (dialog.GeneralGroup.Single(f => f.Text == label))
                {
                    case PasswordTextListItemModel password: password.Value = (string)value; break;
                    case TextListItemModel text: text.Value = (string)value; break;
                    case ComboBoxListItemModel combo: combo.SelectedItem = value; break;
                }
            dialog.RetryCommand();
            return dialog;
        }

        private static T Menu<T>(HeadlessSetup setup) => setup.Shown.OfType<MainViewModel>().Single().RightMenuModelsDevice
            .OfType<MenuItemModel>().Select(m => m.Content).OfType<T>().Single();

        private static HeadlessSetup StartInStartView()
        {
            var setup = HeadlessSetup.StartApp();
            // The window's start view is up (its presenter sets this on showing it).
            setup.Shown.OfType<MainViewModel>().Single().InStartView = true;
            // The settings as the desktop keeps them, less the main window's placement (WPF does not run here).
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(new HeadlessSettings());
            return setup;
        }

        /// <summary>Connection settings: a remote server connection added, kept selected and saved.</summary>
        private static void ChooseRemoteServer(HeadlessSetup setup, int port)
        {
            var settings = (ConnectionSettingsDesktopViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            settings.AddConnectionCommand();
            var add = Until(() => setup.Shown.OfType<AddConnectionDesktopViewModel>().FirstOrDefault());
            add.OsmServerSelectedCommand();
            var fields = add.ConnectionDefinitionGroup.Where(f => f.IsVisible).OfType<TextListItemModel>().ToList();
            foreach (var (label, value) in new[] { (Resource.Name, "office"), (Resource.Ip, "127.0.0.1"), (Resource.Port, port.ToString()), (Resource.AnalyzerName, "tester") })
                fields.Single(f => f.Text == label).Value = value;
            add.AddConnectionCommand();
            Until(() => settings.ConnectionsGroup.Any(c => c.IsSelected));
            settings.SaveConfigurationCommand();
        }

        [Fact]
        public async Task RemoteServerChosenInConnectionSettingsReadsThePanelAfterThePrompts()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            var communicator = new Communicator(panel);
            communicator.Configuration.AddRange(ServersTests.MemoryMap().Serialize(ServersTests.Blank().Config));
            var port = ServersTests.FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "4321") { Password = "secret" };
            var setup = StartInStartView();

            ChooseRemoteServer(setup, port);
            Assert.IsType<OsmConnectionService>(Mvx.IoCProvider.Resolve<IConnectionService>());

            var read = Menu<ReadConfigurationViewModel>(setup);
            var reading = read.StartReadConfigurationCommand();
            // The server asks to sign in: the password prompt, after which the read offers a retry.
            Answer(setup, (Resource.OsmPassword, "secret"));
            Assert.False(await reading);
            var progress = setup.Shown.OfType<ProgressDialogViewModel>().Single();
            Assert.True(progress.ShowRetry);
            progress.RetryCommand();
            // The device is chosen from the server's list by its serial number, access code and type (the list offers MiniOsm and MasterOsm,
            // which name no server type, so the panel's "cp" is set on it); then the panel's service code.
            Answer(setup, (Resource.SerialNumber, "10597059"), (Resource.DeviceAccessCode, "4321"), (Resource.Type, OsmDeviceType.CP));
            Answer(setup, (Resource.ServiceCode, "1234"));

            Assert.True(Until(() => !setup.Shown.Contains(progress)));
            var device = Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext;
            Assert.Equal(DeviceType.CPX230NWB, device.Type);
            Assert.Equal(0x00A1B2C3u, device.SerialNumber);
        }

        [Fact]
        public async Task RemoteServerReadAsksTheAccessCodeAgainWhenTheServerRefusesIt()
        {
            var communicator = new Communicator(new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678"));
            communicator.Configuration.AddRange(ServersTests.MemoryMap().Serialize(ServersTests.Blank().Config));
            var port = ServersTests.FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "4321");
            var setup = StartInStartView();
            ChooseRemoteServer(setup, port);

            var reading = Menu<ReadConfigurationViewModel>(setup).StartReadConfigurationCommand();
            // A wrong access code typed: the server's entry refuses it, and the prompt comes back with the reason.
            Answer(setup, (Resource.SerialNumber, "10597059"), (Resource.DeviceAccessCode, "1111"), (Resource.Type, OsmDeviceType.CP));
            Answer(setup, (Resource.ServiceCode, "1234"));
            var again = Answer(setup, (Resource.SerialNumber, "10597059"), (Resource.DeviceAccessCode, "4321"), (Resource.Type, OsmDeviceType.CP));

            Assert.True(await reading);
            Assert.Equal(Resource.InvalidAccessCode, again.ExtraInfo);
            Assert.Equal(Resource.WrongOsmData, again.Title);
            Assert.Equal(0x00A1B2C3u, Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext.SerialNumber);
        }

        [Fact]
        public async Task ReportIssueFromTheInfoPageReachesTheBackEndWithTheConfigurationTheLogAndTheChosenFile()
        {
            var setup = HeadlessSetup.StartApp();
            // The desktop's App logs its arguments on activation, so the session's log file is there.
            NLog.LogManager.GetLogger("App").Info("Arguments: ");
            var picked = new ChosenFile { Path = Path.Combine(Directory.CreateTempSubdirectory().FullName, "notes.txt") };
            File.WriteAllText(picked.Path, "siren sounds twice");
            Mvx.IoCProvider.RegisterSingleton<BrabeTia.Desktop.Services.IWindowsDialogService>(picked);
            // A configuration in memory, as a read or a new configuration leaves it.
            var context = Mvx.IoCProvider.Resolve<IDataContext>();
            context.CurrentContext = Mvx.IoCProvider.Resolve<IDeviceService>().DeserializeDevice(DeviceType.CPX230NWB,
                Mvx.IoCProvider.Resolve<IAssetsService>().GetResourceTextAssets("blank_cpx230nwb"));
            context.ObservableDevice = ObservableDeviceFactory.Create(context.CurrentContext, Mvx.IoCProvider.Resolve<IEventMonitoringService>().GetEvents(context.CurrentContext));
            var info = Menu<InfoViewModel>(setup);
            await Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate(info);
            string snack = null;
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<SnackBarMessage>(m => snack = m.SnackBarMessageModel.Message, MvxReference.Strong);

            info.ReportIssueCommand();
            var report = Until(() => setup.Shown.OfType<ReportIssueDesktopViewModel>().FirstOrDefault());
            report.Message = "Zone 3 keeps tripping";
            report.AdditionalOptionsGroup.OfType<TextListItemModel>().Single(f => f.Text == Resource.Email).Value = "installer@example.com";
            report.AdditionalOptionsGroup.OfType<CheckableListItemModel>().Single().Checked = true;
            report.ChooseFileCommand();
            report.SendEmailsCommand();

            Assert.Equal(Resource.EmailHasBeenSent, Until(() => snack));
            Assert.DoesNotContain(info, setup.Shown);
            var posted = BackendTests.Server.Reports.Single(r => r.Message == "Zone 3 keeps tripping");
            Assert.Equal("installer@example.com", posted.Sender);
            Assert.Equal("siren sounds twice", Encoding.UTF8.GetString(posted.Attachments[picked.Path]));
            Assert.Contains(Mvx.IoCProvider.Resolve<ILoggerService>().GetLoggerFilePath(), posted.Attachments.Keys);
            Assert.NotEmpty(posted.Attachments["config.emi"]);
        }

        [Fact]
        public async Task UpdateCheckAtStartOffersTheNewVersionWhichIsDownloadedForTheInstaller()
        {
            var current = new ApplicationDesktopService().GetVerion().Split('.');
            // Above any version published before, so it is the back end's current one.
            var newer = BackendTests.Server.Publish($"{int.Parse(current[0]) + 1 + BackendTests.Server.Versions.Count}.0.0.0", "setup-next.msi", new byte[] { 5, 6, 7 });
            string saved = null;
            var setup = HeadlessSetup.StartApp();
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<UpdateApplicationMessage>(m => saved = m.FileName, MvxReference.Strong);

            // The window's presenter tells that the start view is up; a second later the program asks the back end.
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new StartViewInitializedMessage(this));
            var dialog = Until(() => setup.Shown.OfType<NewApplicationVersionDialogViewModel>().FirstOrDefault());
            Assert.Equal(newer.Number, dialog.NewVersion);
            // The info page, built at start, shows the same version.
            Assert.Equal(newer.Number, Until(() => Menu<InfoViewModel>(setup).AvailableVersion));
            dialog.UpdateCommand();

            Assert.Equal(newer.Data, File.ReadAllBytes(Until(() => saved)));
            Assert.Equal("setup-next.msi", Path.GetFileName(saved));
            Assert.False(dialog.ShowError);
        }

        [Fact]
        public async Task ReportIssueLeavesOutAChosenFileOverOneMegabyteAndSendsTheRest()
        {
            var setup = HeadlessSetup.StartApp();
            NLog.LogManager.GetLogger("App").Info("Arguments: ");
            var picked = new ChosenFile { Path = Path.Combine(Directory.CreateTempSubdirectory().FullName, "dump.bin") };
            File.WriteAllBytes(picked.Path, new byte[1048577]);
            Mvx.IoCProvider.RegisterSingleton<BrabeTia.Desktop.Services.IWindowsDialogService>(picked);
            var info = Menu<InfoViewModel>(setup);
            await Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate(info);

            info.ReportIssueCommand();
            var report = Until(() => setup.Shown.OfType<ReportIssueDesktopViewModel>().FirstOrDefault());
            report.Message = "Memory dump attached";
            report.ChooseFileCommand();
            report.SendEmailsCommand();

            Assert.True(report.IsAttachmentTooBig);
            var posted = Until(() => BackendTests.Server.Reports.SingleOrDefault(r => r.Message == "Memory dump attached"));
            Assert.Equal(new[] { Mvx.IoCProvider.Resolve<ILoggerService>().GetLoggerFilePath() }, posted.Attachments.Keys);
        }

        /// <summary>The settings as the desktop keeps them in the given folder, and the update service Setup registers on them.</summary>
        private static void SettingsIn(string folder)
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder);
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(new HeadlessSettings());
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IUpdateService, UpdateDesktopService>();
        }

        [Fact]
        public void VersionSkippedInTheNewVersionDialogIsNotOfferedAtTheNextStart()
        {
            var current = new ApplicationDesktopService().GetVerion().Split('.');
            var newer = BackendTests.Server.Publish($"{int.Parse(current[0]) + 1 + BackendTests.Server.Versions.Count}.0.0.0", "setup-skip.msi", new byte[] { 9 });
            var setup = HeadlessSetup.StartApp();
            var folder = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
            SettingsIn(folder);
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new StartViewInitializedMessage(this));
            var dialog = Until(() => setup.Shown.OfType<NewApplicationVersionDialogViewModel>().FirstOrDefault());

            dialog.SkipThisVersionCommand();

            Assert.DoesNotContain(dialog, setup.Shown);
            setup = HeadlessSetup.StartApp();
            SettingsIn(folder);
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new StartViewInitializedMessage(this));
            var update = Mvx.IoCProvider.Resolve<IUpdateService>();
            // The check at start has asked the back end; it offers nothing.
            Assert.Equal(newer.Number, Until(() => update.GetAvaliableVersion()));
            Thread.Sleep(200);
            Assert.Empty(setup.Shown.OfType<NewApplicationVersionDialogViewModel>());
            Assert.True(update.IsNewerVersionAvailable(false));
        }
    }
}
