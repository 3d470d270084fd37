using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross;
using OsmServerStandIn;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The jobs that reach a server, run the way the program joins them.
    [Collection("Process container")]
    public class RemoteJobsTests
    {
        private static T Until<T>(Func<T> value, int seconds = 30)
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

        [Fact]
        public async Task RemoteServerChosenInConnectionSettingsReadsThePanelAfterThePrompts()
        {
            var panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
            var communicator = new Communicator(panel);
            communicator.Configuration.AddRange(ServersTests.MemoryMap().Serialize(ServersTests.Blank().Config));
            var port = ServersTests.FreePort();
            using var server = new OsmServer(communicator, port, "cp", "10597059", "4321") { Password = "secret" };
            var setup = HeadlessSetup.StartApp();
            // The window's start view is up (its presenter sets this on showing it).
            setup.Shown.OfType<MainViewModel>().Single().InStartView = true;
            // The settings as the desktop keeps them, less the main window's placement (WPF does not run here).
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(new DesktopTests.HeadlessSettings());

            // Connection settings: add a remote server connection, keep it selected, save.
            var settings = (ConnectionSettingsDesktopViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            settings.AddConnectionCommand();
            var add = Until(() => setup.Shown.OfType<AddConnectionDesktopViewModel>().FirstOrDefault());
            add.OsmServerSelectedCommand();
            var fields = add.ConnectionDefinitionGroup.Where(f => f.IsVisible).OfType<TextListItemModel>().ToList();
            foreach (var (label, value) in new[] { (Resource.Name, "office"), (Resource.Ip, "127.0.0.1"), (Resource.Port, port.ToString()), (Resource.AnalyzerName, "tester") })
                fields.Single(f => f.Text == label).Value = value;
            add.AddConnectionCommand();
            Until(() => settings.ConnectionsGroup.Count == 1);
            settings.SaveConfigurationCommand();
            Assert.IsType<OsmConnectionService>(Mvx.IoCProvider.Resolve<IConnectionService>());

            var read = Mvx.IoCProvider.IoCConstruct<ReadConfigurationViewModel>();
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
    }
}
