using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Exceptions;
using GaltaLio.Services;
using GaltaLio.Services.OsmCommandClient;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Desktop.Services;
using Xunit;

namespace Core.Tests
{
    // New, save and open run through the program's services as App.cs joins them, up to the device set in
    // memory; the steps after it (events, observable device) are not covered here.
    [Collection("Process container")]
    public class ConfigurationFileTests
    {
        private readonly IDataContext _context;
        private readonly IAssetsService _assets = new AssetsDesktopService(null);
        private readonly IMemoryMapService _memoryMap;
        private readonly IEmiService _emi;
        private readonly IDeviceService _devices;
        private readonly ConfigurationService _configuration;
        private readonly DialogNavigation _navigation = new DialogNavigation();

        // The window seam: keeps the dialog the service opens, so the test can answer it.
        private class DialogNavigation : MvxNavigationService
        {
            public DialogNavigation() : base(null, null) { }
            public IMvxViewModel Shown { get; private set; }
            public override Task<TResult> Navigate<TParameter, TResult>(IMvxViewModel<TParameter, TResult> viewModel, TParameter param,
                IMvxBundle presentationBundle = null, CancellationToken token = default)
            {
                Shown = viewModel;
                return base.Navigate(viewModel, param, presentationBundle, token);
            }
        }

        public ConfigurationFileTests()
        {
            var crc = new CrcService();
            var cryptography = new CryptographyService();
            var serialize = new BinarySerializeService();
            _memoryMap = new MemoryMapService(serialize, cryptography, crc);
            var wireless = new WirelessDeviceService(null);
            var smart = new SmartDeviceService(null);
            _emi = new EmiService(_memoryMap, null, cryptography, wireless, smart, new UserService(null, crc, cryptography), crc);
            _devices = new DeviceService(wireless, _memoryMap, serialize, smart);
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            _context = new DataContext(messenger);
            _configuration = new ConfigurationService(messenger, _assets, _navigation, _memoryMap, _emi, _context, _devices, null);
            // What the access-code dialog takes from the container, as App.cs registers it.
            Mvx.IoCProvider.RegisterSingleton(_memoryMap);
            Mvx.IoCProvider.RegisterSingleton<IConfigurationService>(_configuration);
        }

        // NewConfigurationViewModel.NewConfigurationCommand up to the event groups.
        private IDevice NewConfiguration(DeviceType type)
        {
            var selected = _devices.GetAllSupportedDevices().First(d => d.Type == type);
            var file = _assets.GetResourceTextAssets(selected.Properties.BlankFileName);
            _context.CurrentContext = _devices.DeserializeDevice(selected.Type, file);
            return _context.CurrentContext;
        }

        private uint InputDelay(IDevice device) => _memoryMap.GetParam<CpxInputDelay>(device.Config, 10).Value;

        private void ChangeInputDelay() => _memoryMap.SetParam(_context.FileContext.Config, new CpxInputDelay(10) { Value = 4321 });

        [Theory]
        [InlineData(DeviceType.CPX300W)]
        [InlineData(DeviceType.CPX230NWB)]
        [InlineData(DeviceType.CPX200NB)]
        public void NewConfigurationLoadsTheBlankTemplateOfTheChosenType(DeviceType type)
        {
            var device = NewConfiguration(type);

            Assert.Equal(type, device.Type);
            Assert.Equal(type, _devices.GetDeviceType(device.Config));
        }

        // A template whose type metadata names a type outside the program is refused, not built with that type.
        [Fact]
        public void TemplateNamingAForeignTypeIsRefused()
        {
            var file = _assets.GetResourceTextAssets(_devices.GetAllSupportedDevices().First(d => d.Type == DeviceType.CPX300W).Properties.BlankFileName)
                .Replace("\"SmartTags\": []", "\"SmartTags\": {\"$type\": \"System.Collections.ObjectModel.Collection`1[[GaltaLio.Domain.SmartTag.SmartTag, GaltaLio.Domain]], System.Private.CoreLib\", \"$values\": []}");

            Assert.Null(_devices.DeserializeDevice(DeviceType.CPX300W, file));
        }

        [Fact]
        public void SavedCmiOpensBackToTheSameConfiguration()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX230NWB);
            ChangeInputDelay();

            var file = _configuration.GetFileContent(false);
            var opened = _devices.CreateNewDevice(_memoryMap.Deserialize(file, true));

            Assert.Equal(DeviceType.CPX230NWB, opened.Type);
            Assert.Equal(4321u, InputDelay(opened));
        }

        [Fact]
        public void SavedEmiOpensBackWithItsInstallerCode()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX300W);
            ChangeInputDelay();
            const string installerCode = "4711";
            _memoryMap.SetParam(_context.FileContext.Config, new CpxInstallerCode { Value = installerCode });

            var emiConfig = _emi.Deserialize(_configuration.GetFileContent(true));

            var access = _configuration.AccessToEmiFromCode(installerCode, emiConfig);
            Assert.Equal(AuthorizationType.Installer, access.AuthorizationType);
            var opened = _devices.CreateNewDevice(emiConfig, access.AuthorizationType, true);
            Assert.Equal(DeviceType.CPX300W, opened.Type);
            Assert.Equal(4321u, InputDelay(opened));
        }

        // The simulated remote panel opens a saved .emi from its device folder, MockOsmDevices/<type><serial number>.
        [Fact]
        public void SavedEmiOpensInTheSimulatedRemotePanel()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX230NWB);
            var serial = Guid.NewGuid().ToString("N");
            var folder = Directory.CreateDirectory(Path.Combine("MockOsmDevices", "CP" + serial)).FullName;
            File.WriteAllBytes(Path.Combine(folder, "config.emi"), _configuration.GetFileContent(true));
            File.WriteAllText(Path.Combine(folder, "attributes.txt"), "27: 0\n28: 16\n");
            File.WriteAllText(Path.Combine(folder, "efifo.txt"), "");
            var panel = new NetConnectionEmi(new FileDesktopService());

            try { panel.Open(new OsmDeviceConnection { DeviceType = OsmDeviceType.CP, SerialNumber = serial }); }
            finally { Directory.Delete(folder, true); }

            Assert.True(panel.Connected);
        }

        [Fact]
        public async Task OpeningAnEmiAsksForItsCodeAndRefusesAWrongOne()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX300W);
            _memoryMap.SetParam(_context.FileContext.Config, new CpxInstallerCode { Value = "4711" });
            var file = _configuration.GetFileContent(true);

            var load = _configuration.LoadConfiguration(file, true, "1111", false);
            var dialog = Assert.IsType<AccessToEmiFileDialogViewModel>(_navigation.Shown);
            ((PasswordTextListItemModel)dialog.PasswordGroup.Single()).Value = "1234";
            dialog.OpenCommand();

            Assert.True(dialog.ErrorVisible);
            Assert.False(load.IsCompleted);
            await dialog.CloseCommand();
            Assert.False(await load);
        }

        // ConfigurationService.MigrateConfiguration up to SetLoadedConfiguration.
        [Fact]
        public void MigrationCarriesASharedSettingOntoTheOtherTypesTemplate()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX200NB);
            ChangeInputDelay();
            var emiConfig = _emi.Deserialize(_configuration.GetFileContent(true));

            var target = NewConfiguration(DeviceType.CPX300W);
            var migrated = _devices.CreateNewDeviceWithImport(target.Config, emiConfig, AuthorizationType.Installer, out var notImported);

            Assert.Equal(DeviceType.CPX300W, migrated.Type);
            Assert.Equal(4321u, InputDelay(migrated));
            Assert.Empty(notImported);
        }

        [Fact]
        public async Task DamagedFileIsRefusedByItsCrc()
        {
            _context.FileContext = NewConfiguration(DeviceType.CPX200NB);
            var file = _configuration.GetFileContent(false);
            file[file.Length - 1] ^= 0x01;

            Assert.Throws<WrongCrcException>(() => _memoryMap.Deserialize(file, true));
            Assert.False(await _configuration.LoadConfiguration(file, false, null, false));
        }
    }
}
