using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device.Transmitters;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using VALNOTEC.Config.Two.Core.Factories;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.ConfigurationViewModels.NewConfigurationViewModels.ImportViews;
using Xunit;

namespace Core.Tests
{
    // New, save, open and migration through the view models the desktop joins. The menu pages' own jobs are
    // another issue's: where a test needs no page, it closes the main view model, so no page listens to the load.
    [Collection("Process container")]
    public class NewConfigurationTests
    {
        private readonly ChosenFile _file = new ChosenFile { Path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) };
        private HeadlessSetup _setup;
        private IDataContext Context => Mvx.IoCProvider.Resolve<IDataContext>();
        private IMemoryMapService MemoryMap => Mvx.IoCProvider.Resolve<IMemoryMapService>();

        private MainViewModel Start(bool withPages)
        {
            _setup = HeadlessSetup.StartApp();
            Mvx.IoCProvider.RegisterSingleton<IWindowsDialogService>(_file);
            var main = _setup.Shown.OfType<MainViewModel>().Single();
            if (!withPages)
            {
                main.Dispose();
            }
            return main;
        }

        private void NewConfiguration(DeviceType type)
        {
            var dialog = Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>();
            dialog.NewConfigurationCommand(dialog.ControlPanels.Concat(dialog.Transmitters).Single(d => d.Type == type));
        }

        // A setting each family has: a CPX input delay, a transmitter's installer code.
        private void ChangeSetting() => MemoryMap.SetParam(Context.CurrentContext.Config, Context.CurrentContext is ICpxDevice
            ? (GaltaLio.Domain.MemoryMap.Params.Param)new CpxInputDelay(10) { Value = 4321 } : new TransmitterInstallerCode { Value = "4321" });

        private string Setting(IDevice device) => device is ICpxDevice
            ? MemoryMap.GetParam<CpxInputDelay>(device.Config, 10).Value.ToString() : MemoryMap.GetParam<TransmitterInstallerCode>(device.Config).Value;

        private async Task<bool> SaveAs(string extension)
        {
            _file.Path += extension;
            return (bool)await ((SaveConfigurationDesktopViewModel)Mvx.IoCProvider.Resolve<ISaveConfigurationViewModel>()).RenavigateAction();
        }

        private static void WaitFor(System.Func<bool> done)
        {
            for (var i = 0; i < 1200 && !done(); i++) Thread.Sleep(50);
        }

        [Fact]
        public void NewConfigurationOfEveryOfferedTypeLoadsItsTemplateIntoMemory()
        {
            Start(false);
            var created = new List<string>();
            using var token = Mvx.IoCProvider.Resolve<IMvxMessenger>().Subscribe<SnackBarMessage>(m => created.Add(m.SnackBarMessageModel.Message));
            var offered = Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>();
            foreach (var type in offered.ControlPanels.Concat(offered.Transmitters).Select(d => d.Type).ToList())
            {
                NewConfiguration(type);

                Assert.Equal(type, Context.CurrentContext.Type);
                Assert.Equal(type, Context.CurrentContext.Config.DeviceType);
                Assert.Equal(type, Context.ObservableDevice.Type);
                Assert.Equal(string.Format(Resource.ConfigurationCreationSuccessTemplate, type.EnumDescriptionToString()), created.Last());
            }
            Assert.Equal(14, created.Count);
        }

        [Theory]
        [InlineData(DeviceType.CPX300W)]
        [InlineData(DeviceType.CPX230NWB)]
        [InlineData(DeviceType.CPX200NB)]
        [InlineData(DeviceType.LX20B)]
        [InlineData(DeviceType.LX30B)]
        [InlineData(DeviceType.LX2NB)]
        [InlineData(DeviceType.LX3NB)]
        [InlineData(DeviceType.LX2M)]
        [InlineData(DeviceType.LX400XC)]
        [InlineData(DeviceType.WX2NB)]
        [InlineData(DeviceType.PX200NB)]
        [InlineData(DeviceType.EPX400)]
        [InlineData(DeviceType.EPX400XC)]
        [InlineData(DeviceType.EPX400A20CU)]
        public void NewConfigurationBuildsTheLeftMenuOfItsType(DeviceType type)
        {
            var main = Start(true);

            NewConfiguration(type);

            var menu = GaltaLio.Factories.DeviceFactory.GetBlankDevice(type).GetLeftMenuItems().Select(m => (m.Type, m.Content?.GetType())).ToList();
            Assert.Contains(main.LeftMenuTabs, m => m.Type == MenuItemType.Summary);
            Assert.All(main.LeftMenuTabs, m => Assert.Contains((m.Type, m.Content?.GetType()), menu));
        }

        [Theory]
        [InlineData(DeviceType.CPX230NWB, ".cmi")]
        [InlineData(DeviceType.LX20B, ".cmi")]
        [InlineData(DeviceType.CPX230NWB, ".emi")]
        public async Task SavedThroughTheSaveDialogOpensBackThroughTheOpenDialog(DeviceType type, string extension)
        {
            Start(false);
            NewConfiguration(type);
            ChangeSetting();
            Assert.True(await SaveAs(extension));
            NewConfiguration(type);
            Assert.NotEqual("4321", Setting(Context.CurrentContext));

            var open = ((OpenConfigurationDesktopViewModel)Mvx.IoCProvider.Resolve<IOpenConfigurationViewModel>()).RenavigateAction();
            if (extension == ".emi")
            {
                // A saved .emi holds the blank's service code, which opens it without asking.
                Assert.DoesNotContain(_setup.Shown, v => v is AccessToEmiFileDialogViewModel);
            }

            Assert.True((bool)await open);
            Assert.Equal(2, _file.Asked);
            Assert.Equal(type, Context.CurrentContext.Type);
            Assert.Equal("4321", Setting(Context.CurrentContext));
        }

        // The template's pools, saved once and opened, give the partitions and inputs their factory defaults.
        [Fact]
        public void TransmitterTemplateSavedOnceOpensWithItsPools()
        {
            Start(false);
            var devices = Mvx.IoCProvider.Resolve<IDeviceService>();
            var blank = devices.DeserializeDevice(DeviceType.LX20B, Mvx.IoCProvider.Resolve<IAssetsService>().GetResourceTextAssets("blank_lx20b"));

            var opened = (ITransmitterDevice)devices.CreateNewDevice(MemoryMap.Deserialize(MemoryMap.Serialize(blank.Config, 0), true));

            Assert.Equal(blank.Counts.Partitions, opened.Partitions.Count);
            Assert.All(opened.Partitions, p => Assert.Equal(30, p.TimeForEntry));
            Assert.All(opened.WiredInputs, i => Assert.Equal(40u, ((ITransmitterWiredInput)i).Sensitivity));
        }

        [Fact]
        public async Task AnEmiWithItsOwnCodesAsksForOneOnOpeningAndTakesTheRightOne()
        {
            Start(false);
            NewConfiguration(DeviceType.CPX300W);
            MemoryMap.SetParam(Context.CurrentContext.Config, new CpxServiceCode { Value = "2468" });
            MemoryMap.SetParam(Context.CurrentContext.Config, new CpxInstallerCode { Value = "4711" });
            ChangeSetting();
            Assert.True(await SaveAs(".emi"));
            NewConfiguration(DeviceType.CPX300W);

            var open = ((OpenConfigurationDesktopViewModel)Mvx.IoCProvider.Resolve<IOpenConfigurationViewModel>()).RenavigateAction();
            var ask = _setup.Shown.OfType<AccessToEmiFileDialogViewModel>().Single();
            var code = (PasswordTextListItemModel)ask.PasswordGroup.Single();
            code.Value = "1357";
            ask.OpenCommand();
            Assert.True(ask.ErrorVisible);
            code.Value = "2468";
            ask.OpenCommand();

            Assert.True((bool)await open);
            Assert.Equal(AuthorizationType.FirmwareUpdate, Context.CurrentContext.AuthorizationType);
            Assert.Equal("4321", Setting(Context.CurrentContext));
        }

        [Fact]
        public async Task AFieldThatFailsValidationStopsTheSaveBeforeTheFileDialog()
        {
            var main = Start(true);
            NewConfiguration(DeviceType.CPX300W);
            var settings = main.LeftMenuTabs.Select(m => m.Content).OfType<ControlPanelSettingsViewModel>().Single();
            var installerCode = settings.AccessAndAuthorizationGroup.Items.OfType<PasswordTextListItemModel>().Single(f => f.Text == Resource.InstallerCode);
            installerCode.SetAnyValue("x");

            Assert.False(await SaveAs(".cmi"));
            Assert.Same(installerCode, ValidatorAssistant.FirstWrongField);
            Assert.Equal(0, _file.Asked);
            Assert.False(File.Exists(_file.Path));
        }

        // What the desktop's MainView does with LoadConfigFromArgsMessage: the first argument is the file,
        // the second its access code.
        [Fact]
        public async Task AnEmiGivenOnTheCommandLineWithItsCodeOpensWithoutAsking()
        {
            Start(false);
            NewConfiguration(DeviceType.CPX300W);
            ChangeSetting();
            MemoryMap.SetParam(Context.CurrentContext.Config, new CpxServiceCode { Value = "2468" });
            MemoryMap.SetParam(Context.CurrentContext.Config, new CpxInstallerCode { Value = "4711" });
            Assert.True(await SaveAs(".emi"));
            var args = new[] { _file.Path, "4711" };

            Assert.Equal(FileExtension.Emi, Mvx.IoCProvider.Resolve<IFileService>().GetExtensionFromPath(args[0]));
            var open = (OpenConfigurationDesktopViewModel)Mvx.IoCProvider.Resolve<IOpenConfigurationViewModel>();
            Assert.True(await open.LoadConfiguration(args[0], args.Length > 1 ? args[1] : null, args.Length <= 1));

            Assert.DoesNotContain(_setup.Shown, v => v is AccessToEmiFileDialogViewModel);
            Assert.Equal(AuthorizationType.Installer, Context.CurrentContext.AuthorizationType);
            Assert.Equal("4321", Setting(Context.CurrentContext));
        }

        [Fact]
        public async Task MigrationCarriesASavedSettingOntoTheChosenTypesBlankTemplate()
        {
            Start(false);
            NewConfiguration(DeviceType.CPX200NB);
            ChangeSetting();
            Assert.True(await SaveAs(".emi"));
            var migration = (MigrationDesktopViewModel)Mvx.IoCProvider.Resolve<IMigrationViewModel>();

            migration.GetPathToFileCommand();
            Assert.Equal(DeviceType.CPX200NB, migration.FromDevice.Type);
            migration.SetTargetDeviceCommand(migration.Devices.Single(d => d.Type == DeviceType.CPX300W));
            migration.MigrateCommand();
            WaitFor(() => Context.CurrentContext.Type == DeviceType.CPX300W);

            Assert.Equal(DeviceType.CPX300W, Context.CurrentContext.Type);
            Assert.Equal("4321", Setting(Context.CurrentContext));
            Assert.NotNull(migration.MigrationResultDialog);
        }
    }
}
