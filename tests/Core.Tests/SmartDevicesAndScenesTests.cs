using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Connection;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using BrabeTia.MvvmApp.Messages;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using Xunit;

namespace Core.Tests
{
    // Each test starts the app on the panel stand-in with a new CPX300W configuration and works the smart-home
    // page's devices tab (or a scene) against the panel, whose installer code the app has stored.
    [Collection("Process container")]
    public class SmartDevicesAndScenesTests
    {
        private const string Plug = "CW,h1M271,h1T3,h1D1,n\"Plug\"";
        private readonly AlarmPanel _panel = new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, 0x00A1B2C3, "1234", "5678");
        private HeadlessSetup _setup;
        private MainViewModel _main;
        private IDataContext _context;

        private static void Wait(System.Func<bool> done) => Assert.True(SpinWait.SpinUntil(done, 60000));

        // The app as the desktop starts it, NewConfigurationCommand, then the smart-home page's devices tab.
        private SmartHomeDevicesViewModel Devices()
        {
            _setup = HeadlessSetup.StartApp(_panel);
            _main = (MainViewModel)_setup.Shown.Single();
            Mvx.IoCProvider.Resolve<IAppConfigurationService>().SetServiceOrInstallerCode(0x00A1B2C3, DeviceType.CPX230NWB, "5678");
            var dialog = Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>();
            dialog.NewConfigurationCommand(dialog.ControlPanels.First(d => d.Type == DeviceType.CPX300W));
            _context = Mvx.IoCProvider.Resolve<IDataContext>();
            return Open<SmartHomeDesktopViewModel>().SmartHomeDevicesViewModel;
        }

        private T Open<T>() where T : BaseViewModel
        {
            var item = _main.LeftMenuTabs.OfType<MenuItemModel>().Single(m => m.Content is T);
            var click = AsyncVoidCall.Start(() => _main.SetContent(item, true));
            Wait(() => click.Ended && _setup.Shown.Contains(item.Content));
            return (T)item.Content;
        }

        private ICpxDevice SaveAndOpen()
        {
            Open<SummaryViewModel>();
            var picker = new ChosenFile { Path = Path.Combine(Directory.CreateTempSubdirectory().FullName, "saved.emi") };
            var save = new SaveConfigurationDesktopViewModel(Mvx.IoCProvider.Resolve<IConfigurationService>(), picker,
                new FileDesktopService(), Mvx.IoCProvider.Resolve<IDeviceService>(), _context);
            Assert.True((bool)save.RenavigateAction().Result);
            var emi = Mvx.IoCProvider.Resolve<IEmiService>().Deserialize(File.ReadAllBytes(picker.Path));
            var code = Mvx.IoCProvider.Resolve<IMemoryMapService>().GetParam<CpxInstallerCode>(_context.CurrentContext.Config).Value;
            var access = Mvx.IoCProvider.Resolve<IConfigurationService>().AccessToEmiFromCode(code, emi);
            return (ICpxDevice)Mvx.IoCProvider.Resolve<IDeviceService>().CreateNewDevice(emi, access.AuthorizationType, true);
        }

        [Fact]
        public void DevicePairedAtThePanelIsOnThePageAndInTheSavedFile()
        {
            var devices = Devices();
            string snack = null;
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<SnackBarMessage>(m => snack = m.SnackBarMessageModel.Message, MvxReference.Strong);

            _panel.PressButton(Plug);
            devices.PairDeviceCommand();
            Wait(() => snack != null);
            Assert.Equal(Resource.CorrectlyPairedDevice, snack);
            var saved = SaveAndOpen();

            var plug = Assert.Single(saved.SmartDevices);
            Assert.Equal((int)AlarmPanel.ZWaveOffset + 1, plug.SerialNumber);
            Assert.Equal(SmartDeviceClass.Wallplug, plug.Class);
            Assert.Equal("Plug", plug.Name);
            Assert.Equal("N10001," + Plug, _panel.Lines[10001]);
            Assert.Equal('n', _panel.DatabaseMode);
        }

        // A wall plug of a known type gets its advanced parameters' defaults on the page; the saved file keeps them.
        [Fact]
        public void AdvancedParametersOfAPairedDeviceAreInTheSavedFile()
        {
            var devices = Devices();
            string snack = null;
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<SnackBarMessage>(m => snack = m.SnackBarMessageModel.Message, MvxReference.Strong);

            _panel.PressButton("CW,h1M271,h1T1538,h1D1,n\"Plug\"");
            devices.PairDeviceCommand();
            Wait(() => snack != null);
            var onPage = devices.SmartDeviceViewModels.Single().SmartDevice.BaseDevice.AdvancedParameters;
            Assert.Equal(new uint[] { 1, 1, 0 }, onPage);

            Assert.Equal(onPage, Assert.Single(SaveAndOpen().SmartDevices).AdvancedParameters);
        }

        // The output chosen on a paired device's page is in the saved file.
        [Fact]
        public void OutputChosenForAPairedDeviceIsInTheSavedFile()
        {
            var devices = Devices();
            _panel.PressButton(Plug);
            devices.PairDeviceCommand();
            Wait(() => devices.SmartDeviceViewModels.Count == 1);
            var device = devices.SmartDeviceViewModels.Single();
            device.ViewAppearing();
            var output = device.GeneralOptionsGroup.Items.OfType<ComboBoxListItemModel>().Single(i => i.Text == Resource.Output);
            output.SelectedItem = 2;
            var saved = SaveAndOpen();

            Assert.Equal(1, ((ISmartDeviceOutput)Assert.Single(saved.SmartDevices)).LineOut);
        }

        [Fact]
        public void DeviceUnpairedAtThePanelLeavesThePage()
        {
            _panel.Lines[10001] = "N10001," + Plug;
            _panel.Lines[10002] = "N10002,CD,h1M271,h1T4,h1D1,n\"Lamp\"";
            var devices = Devices();

            _panel.PressButton(Plug);
            devices.UnpairDeviceCommand();
            Wait(() => !_panel.Lines.ContainsKey(10001) && devices.SmartDeviceViewModels.Count == 1);

            Assert.Equal("Lamp", devices.SmartDeviceViewModels.Single().SmartDevice.Name);
            Assert.Equal(10002u, Assert.Single(_panel.Lines).Key);
        }

        [Fact]
        public void RefreshListsTheDevicesThePanelHolds()
        {
            _panel.Lines[10002] = "N10002,CD,h1M271,h1T4,h1D1,L40t2,n\"Lamp\"";
            var devices = Devices();

            devices.RefreshDeviceCommand();
            Wait(() => devices.SmartDeviceViewModels.Count == 1);

            var lamp = Assert.IsType<SmartDeviceDimmer>(devices.SmartDeviceViewModels.Single().SmartDevice.BaseDevice);
            Assert.Equal(2, lamp.Node);
            Assert.Equal(40, lamp.DimmerLevel);
            Assert.Equal(271, lamp.Manufacturer);
        }

        [Fact]
        public void PairingIsRefusedOverTheRemoteServer()
        {
            var devices = Devices();
            ((AppConfigurationDesktop)Mvx.IoCProvider.Resolve<IAppConfigurationService>().GetConfiguration()).ConnectionType = ConnectionType.OsmServer;

            devices.PairDeviceCommand();

            var info = Assert.IsType<InfoDialogViewModel>(_setup.Shown.Last());
            Assert.Equal(Resource.SmartActionOsmServerConnectionNotSupported, info.InfoMessage);
            Assert.Equal('n', _panel.DatabaseMode);
        }

        // RunSceneCommand writes the scene as a test scene to the panel's sector 0 and has the panel run it.
        [Fact]
        public void SceneRunIsWrittenToThePanelAndRun()
        {
            Devices();
            var scene = Mvx.IoCProvider.IoCConstruct<SmartHomeSceneViewModel>();
            scene.GeneralOptionsGroup.Items.OfType<TextListItemModel>().Single().Value = "Evening";
            scene.Actions.Add(new SmartHomeActionObservable { Action = new ZWaveActionSwitch { Node = 1, TurnOn = true } });

            scene.RunSceneCommand();
            Wait(() => _panel.ScenesRun.Count > 0);

            Assert.Equal("TEST_Evening", Assert.Single(_panel.ScenesRun));
            var sector = Encoding.UTF8.GetString(_panel.Sectors[0].Data.ToArray());
            Assert.Contains("SCENE-RUN-TEST_Evening", sector);
            Assert.Contains("ON", sector);
        }
    }
}
