using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;
using BrabeTia.Desktop.Services;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using MvvmCross.Navigation;
using VALNOTEC.Config.Two.Core.Models.ZonesAndDevices;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using GaltaLio.Services;
using MvvmCross;
using PanelStandIn;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Services;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The panel jobs through the view models as the desktop joins them, the panel stand-in behind the serial-port seam.
    [Collection("Process container")]
    public class PanelJobsTests
    {
        /// <summary>The serial ports this machine lists (the desktop asks Windows' WMI and Bluetooth for them).</summary>
        private class TwoPorts : ISystemPortsService
        {
            private readonly ICollection<SystemPort> _usb = new[] { "COM3", "COM4" }.Select(n => new SystemPort { Name = n, Text = n, PortType = PortType.USB }).ToList();
            public ICollection<SystemPort> GetUsbPorts() => _usb;
            public ICollection<SystemPort> GetPairedBluetoothDevices() => new List<SystemPort>();
            public ICollection<SystemPort> GetAvailableBluetoothDevices() => new List<SystemPort>();
            public void RefreshAvaliablePorts(CancellationToken token) { }
            public bool PairDevice(SystemPort device) => false;
        }

        private const uint Serial = 0x00A1B2C3;

        // CPX230NWB (as in SnapServiceTests) with the program's default service code.
        private static AlarmPanel Panel(string serviceCode = "0000") => new AlarmPanel(0x00600400, 0x0002030E, 0x8000, 0, Serial, serviceCode, "5678");

        private static IDevice Blank() => Mvx.IoCProvider.Resolve<IDeviceService>().DeserializeDevice(DeviceType.CPX230NWB,
            Mvx.IoCProvider.Resolve<IAssetsService>().GetResourceTextAssets("blank_cpx230nwb"));

        /// <summary>Gives the panel a configuration through the program's SNAP service, as a write to it does, and restarts it.</summary>
        private static void Program(AlarmPanel panel, IDevice device)
        {
            var snap = Mvx.IoCProvider.Resolve<ISnapService>();
            snap.OpenConnection(panel, CancellationToken.None, new ConnectionFeedbackModel { ReceivedMessageFromDevice = () => { }, ChangeProgressValue = _ => { } });
            snap.SetProgrammingModeRequest();
            snap.CheckCode(panel.ServiceCode);
            snap.SendConfig(device.Config, device.Properties);
            // The panel restarts on the new configuration; the programmer's access ends with it.
            snap.ResetDevice();
            snap.CloseConnection();
        }

        /// <summary>Reads the configuration in the panel's memory through the program's SNAP service.</summary>
        private static Config ReadBack(AlarmPanel panel)
        {
            var snap = Mvx.IoCProvider.Resolve<ISnapService>();
            snap.OpenConnection(panel, CancellationToken.None, new ConnectionFeedbackModel { ReceivedMessageFromDevice = () => { }, ChangeProgressValue = _ => { } });
            snap.SetProgrammingModeRequest();
            snap.CheckCode(panel.ServiceCode);
            var config = snap.GetConfig(panel.ServiceCode, DeviceType.CPX230NWB);
            snap.CloseConnection();
            return config;
        }

        private static string ZoneName(Config config) => Mvx.IoCProvider.Resolve<IMemoryMapService>().GetParam<CpxInputName>(config, 0).Value;

        /// <summary>A setting changed as the pages change it: the first zone's name.</summary>
        private static T Renamed<T>(T device, string name = "Front door") where T : IDevice
        {
            Mvx.IoCProvider.Resolve<IMemoryMapService>().SetParam(device.Config, new CpxInputName(0) { Value = name });
            return device;
        }

        /// <summary>The program's read through the connection service the settings chose, with the stored code.</summary>
        private static ICpxDevice ReadThroughService() => (ICpxDevice)Mvx.IoCProvider.Resolve<IConnectionService>().ReadConfiguration(new ReadMemoryInputModel
        {
            Token = CancellationToken.None,
            ConnectionFeedback = new ConnectionFeedbackModel
            {
                UpdateDeviceSteps = _ => { }, UpdateStepNumber = _ => { }, ChangeProgressValue = _ => { }, ReceivedMessageFromDevice = () => { },
                GetSnapCode = (serial, type) => Task.FromResult(Mvx.IoCProvider.Resolve<IAppConfigurationService>().GetServiceOrInstallerCode(serial, type)),
            },
        });

        /// <summary>The configuration in memory as a read leaves it: the device's copy, the edited copy and its observable.</summary>
        private static void InMemory(IDevice device)
        {
            var context = Mvx.IoCProvider.Resolve<IDataContext>();
            context.CurrentContext = device;
            context.DeviceContext = Mvx.IoCProvider.Resolve<IDeviceService>().GetDeviceClone(device);
            context.ObservableDevice = ObservableDeviceFactory.Create(device, Mvx.IoCProvider.Resolve<IEventMonitoringService>().GetEvents(device));
        }

        /// <summary>A detected wireless detector added on the first free zone of the configuration in memory.</summary>
        private static void AddDetector(ICpxDevice device)
        {
            InMemory(device);
            var detector = Mvx.IoCProvider.Resolve<IWirelessDeviceService>().GetDeviceInstance(0x1111111);
            detector.Number = Mvx.IoCProvider.Resolve<IInputService>().GetAvailableWirelessLineId();
            device.WirelessInputs.Add(InputFactory.GetWirelessInput(detector));
        }

        /// <summary>Opens the detection dialog as ZonesAndDevicesViewModel.DetectDeviceCommand does, its type check taking the device.</summary>
        private static DetectWirelessDeviceDialogViewModel Detect(out Task<List<KeeloqFrameSBase>> detected)
        {
            var dialog = Mvx.IoCProvider.IoCConstruct<DetectWirelessDeviceDialogViewModel>();
            dialog.IsCorrectWirelessDeviceType = (device, complete) => new ValidateDeviceTypeResult { DeviceIsSupported = true };
            detected = Mvx.IoCProvider.Resolve<IMvxNavigationService>().Navigate<List<KeeloqFrameSBase>>(dialog);
            return dialog;
        }

        /// <summary>Waits for the program to show a dialog of the given type, as a user sees it appear.</summary>
        private static T Shown<T>(HeadlessSetup setup, T other = null) where T : class
        {
            for (var i = 0; i < 1200; i++)
            {
                if (setup.Shown.ToArray().OfType<T>().LastOrDefault() is T shown && shown != other)
                    return shown;
                Thread.Sleep(50);
            }
            throw new TimeoutException(typeof(T).Name + " was not shown");
        }

        /// <summary>Starts the app on the panel; the window's start view is up (its presenter sets this on showing it).</summary>
        private static HeadlessSetup Start(AlarmPanel panel)
        {
            var setup = HeadlessSetup.StartApp(panel);
            setup.Shown.OfType<MainViewModel>().Single().InStartView = true;
            return setup;
        }

        private static T Menu<T>(HeadlessSetup setup) => setup.Shown.OfType<MainViewModel>().Single().RightMenuModelsDevice
            .OfType<MenuItemModel>().Select(m => m.Content).OfType<T>().Single();

        /// <summary>Opens the connection settings with the settings in the given folder, as the menu entry does.</summary>
        private static ConnectionSettingsDesktopViewModel ConnectionSettings(string folder, out HeadlessSettings settings)
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", folder);
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(settings = new HeadlessSettings());
            Mvx.IoCProvider.RegisterSingleton<ISystemPortsService>(new TwoPorts());
            Mvx.IoCProvider.RegisterSingleton<IAddConnectionViewModel>(Mvx.IoCProvider.IoCConstruct<AddConnectionDesktopViewModel>());
            return (ConnectionSettingsDesktopViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
        }

        [Fact]
        public void ConnectionAddedAndSelectedIsSavedAndReadBackAtTheNextStart()
        {
            var setup = Start(Panel());
            var folder = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
            var dialog = ConnectionSettings(folder, out var settings);

            dialog.AddConnectionCommand();
            var add = Shown<AddConnectionDesktopViewModel>(setup);
            add.SpProgSelectedCommand();
            ((TextListItemModel)add.ConnectionDefinitionGroup[0]).Value = "Panel";
            add.Ports.SelectedItem = add.Ports.ComboBoxItems[0];
            add.InformationPorts.SelectedItem = add.InformationPorts.ComboBoxItems[1];
            add.AddConnectionCommand();
            Assert.True(SpinWait.SpinUntil(() => dialog.ConnectionsGroup.Any(c => c.IsSelected), 60000));
            dialog.SaveConfigurationCommand();

            Assert.IsType<SnapConnectionService>(Mvx.IoCProvider.Resolve<IConnectionService>());
            Assert.Equal("COM3", settings.GetConnectionName());

            HeadlessSetup.StartApp(Panel());
            var next = ConnectionSettings(folder, out settings);

            var connection = Assert.IsType<SpProgConnection>(Assert.Single(next.ConnectionsGroup));
            Assert.True(connection.IsSelected);
            Assert.Equal("Panel", connection.Name);
            Assert.Equal(ConnectionType.SpProg, settings.GetConnectionType());
            Assert.Equal("COM3", settings.GetConnectionName());
            Assert.Equal("COM4", settings.GetInformationConnectionName());
            Assert.IsType<SnapConnectionService>(Mvx.IoCProvider.Resolve<IConnectionService>());
        }

        // The window shows the list that the dialog announces as changed: after an add it is the list the dialog holds.
        [Fact]
        public void ConnectionAddedIsInTheListTheWindowShows()
        {
            var setup = Start(Panel());
            var dialog = ConnectionSettings(Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), out _);
            var shown = dialog.ConnectionsGroup;
            dialog.PropertyChanged += (s, e) => { if (e.PropertyName == nameof(dialog.ConnectionsGroup)) shown = dialog.ConnectionsGroup; };

            dialog.AddConnectionCommand();
            var add = Shown<AddConnectionDesktopViewModel>(setup);
            add.SpProgSelectedCommand();
            ((TextListItemModel)add.ConnectionDefinitionGroup[0]).Value = "Panel";
            add.Ports.SelectedItem = add.Ports.ComboBoxItems[0];
            add.AddConnectionCommand();
            Assert.True(SpinWait.SpinUntil(() => dialog.ConnectionsGroup.Any(c => c.IsSelected), 60000));
            Assert.Same(dialog.ConnectionsGroup, shown);

            // The same after the connection is edited.
            var added = dialog.ConnectionsGroup.Single();
            var edit = AsyncVoidCall.Start(() => dialog.EditConnectionCommand(added));
            Shown<AddConnectionDesktopViewModel>(setup).AddConnectionCommand();
            Assert.True(SpinWait.SpinUntil(() => edit.Ended, 60000));
            Assert.Same(dialog.ConnectionsGroup, shown);
        }

        [Fact]
        public async Task RestoreDefaultsLockedByTheCodeReturnsThePanelsMemoryToTheBlankConfiguration()
        {
            var panel = Panel("4321");
            var setup = Start(panel);
            Program(panel, Renamed(Blank()));

            var restore = Menu<RestoreDefaultsViewModel>(setup).RestoreDefaultsCommand();
            Shown<RestoreDefaultsDialogViewModel>(setup).RestoreCommand();
            // The panel refuses the restoral without its code, and the default code; the user gives it.
            Enter(Shown<PasswordDialogViewModel>(setup), "4321");
            await restore;

            Assert.Equal(ZoneName(Blank().Config), ZoneName(ReadBack(panel)));
            Assert.DoesNotContain(setup.Shown, v => v is ProgressDialogViewModel);
        }

        [Fact]
        public async Task RestoreDefaultsIsNotOfferedOverTheRemoteServer()
        {
            var setup = Start(Panel());
            ((AppConfigurationDesktop)Mvx.IoCProvider.Resolve<IAppConfigurationService>().GetConfiguration()).ConnectionType = ConnectionType.OsmServer;

            await Menu<RestoreDefaultsViewModel>(setup).RestoreDefaultsCommand();

            Assert.Equal(Resource.RestoreDefaultsOsmServerConnectionNotSupported, Shown<InfoDialogViewModel>(setup).InfoMessage);
            Assert.Empty(setup.Shown.OfType<RestoreDefaultsDialogViewModel>());
        }

        [Fact]
        public async Task DetectedWirelessDeviceFillsTheDialogWithItsSerialNumber()
        {
            var panel = Panel();
            var setup = Start(panel);
            InMemory(Blank());
            var dialog = Detect(out var detected);

            // A button pressed on the device: its frame carries the serial number in the fixed part.
            panel.Transmit(0x12345678, 0x00000007, 0xA1111111);
            Assert.True(SpinWait.SpinUntil(() => dialog.IsCorrectDeviceType, 60000));
            dialog.AddCommand();

            Assert.Equal(0x1111111u, dialog.SerialNumber);
            Assert.Contains(Functions.WirelessDeviceSerialNumberToString(0x1111111, false), dialog.DeviceInfo);
            Assert.Equal(0x1111111u, Assert.Single(await detected).SerialNumber);
            Assert.False(panel.Listening);
        }

        [Fact]
        public void DetectedDeviceAlreadyInTheConfigurationIsNotAddedAgain()
        {
            var panel = Panel();
            Start(panel);
            var device = (ICpxDevice)Blank();
            AddDetector(device);
            InMemory(device);
            var dialog = Detect(out _);

            panel.Transmit(0x12345678, 0x00000007, 0xA1111111);

            Assert.True(SpinWait.SpinUntil(() => dialog.ErrorText == Resource.WirelessDeviceWithThisSerialNumberAlreadyExists, 60000));
            Assert.False(dialog.IsCorrectDeviceType);
        }

        [Fact]
        public async Task WrittenSettingUserAndWirelessDeviceReachThePanelAndASecondReadReturnsThem()
        {
            var panel = Panel();
            var setup = Start(panel);
            Program(panel, Blank());
            var device = ReadThroughService();
            // What the pages change in memory: a detected wireless detector on a free zone, a user, a setting.
            AddDetector(device);
            device.Users.Add(new User(device) { Id = 3, Code = "2468", Name = "Anna" });
            var memoryMap = Mvx.IoCProvider.Resolve<IMemoryMapService>();
            memoryMap.SetParam(device.Config, new CpxEthernetPrimaryServerAddress { Value = "127.0.0.1" });

            var write = Menu<WriteConfigurationDialogViewModel>(setup);
            write.ViewAppearing();
            Assert.True(write.CanWrite);
            Assert.True(await write.StartWriteConfigurationCommand());

            Assert.Equal(0x1111111u, BitConverter.ToUInt32(Assert.Single(panel.Radio['d'].Values), 4));
            Assert.Contains((byte)3, panel.Users.Keys);
            var read = ReadThroughService();
            Assert.Equal("127.0.0.1", memoryMap.GetParam<CpxEthernetPrimaryServerAddress>(read.Config).Value);
            Assert.Equal("2468", read.Users.Single(u => u.Id == 3).Code);
            Assert.Equal(0x1111111u, Assert.Single(read.WirelessInputs).WirelessDevice.SerialNumber);
        }

        /// <summary>The user types a code into the code dialog and confirms it.</summary>
        private static void Enter(PasswordDialogViewModel dialog, string code)
        {
            ((PasswordTextListItemModel)dialog.GeneralGroup.Single()).Value = code;
            dialog.RetryCommand();
        }

        [Fact]
        public async Task ReadWithAWrongCodeIsRefusedWithTheProgramsMessage()
        {
            var panel = Panel("4321");
            var setup = Start(panel);
            Program(panel, Blank());

            // The stored (default) code is refused, so the program asks for one; the code typed is refused too.
            var read = Menu<ReadConfigurationViewModel>(setup).StartReadConfigurationCommand();
            var asked = Shown<PasswordDialogViewModel>(setup);
            Assert.Equal(Resource.ServiceOrInstallerCodeRequired, asked.Title);
            Enter(asked, "1111");
            var again = Shown(setup, asked);
            Assert.Equal(Resource.WrongServiceOrInstallerCode, again.Title);
            await again.CloseCommand();

            Assert.False(await read);
            Assert.Null(Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext);
        }

        [Fact]
        public async Task ReadConfigurationBringsThePanelsConfigurationIntoMemoryAndTheLeftMenu()
        {
            var panel = Panel();
            var setup = Start(panel);
            Program(panel, Renamed(Blank()));

            Assert.True(await Menu<ReadConfigurationViewModel>(setup).StartReadConfigurationCommand());

            var context = Mvx.IoCProvider.Resolve<IDataContext>();
            Assert.Equal(DeviceType.CPX230NWB, context.CurrentContext.Type);
            Assert.Equal(Serial, context.CurrentContext.SerialNumber);
            Assert.Equal("Front door", ZoneName(context.CurrentContext.Config));
            var main = setup.Shown.OfType<MainViewModel>().Single();
            Assert.False(main.InStartView);
            Assert.Contains(main.LeftMenuTabs.OfType<MenuItemModel>(), m => m.Content is ZonesAndDevicesViewModel);
        }
    }
}
