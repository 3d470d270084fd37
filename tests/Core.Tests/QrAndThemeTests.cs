using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using GaltaLio.Domain.Device.CpxDevice.Models;
using GaltaLio.Domain.Localization;
using MvvmCross;
using VALNOTEC.Config.Two.Core.Models;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using BrabeTia.Desktop.Services.ThemeService;
using Xunit;
using ZXing;

namespace Core.Tests
{
    [Collection("Process container")]
    public class QrAndThemeTests
    {
        /// <summary>A new configuration of a wireless panel, its device list's "add" dialog opened as the program opens it.</summary>
        private static AddZoneOrDeviceDialogBaseViewModel OpenAddDialog()
        {
            var setup = HeadlessSetup.StartApp();
            var main = (MainViewModel)setup.Shown.Single();
            Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>().NewConfigurationCommand(new Cpx300w());
            main.LeftMenuTabs.OfType<MenuItemModel>().Select(m => m.Content).OfType<ZonesAndDevicesViewModel>().Single().AddZoneOrDeviceCommand();
            return setup.Shown.OfType<AddZoneOrDeviceDialogBaseViewModel>().Single();
        }

        private static string SerialField(AddZoneOrDeviceDialogBaseViewModel dialog) => ((TextListItemModel)dialog.SerialNumberGroup.Items.Single()).Value;

        // The scan dialog's reader is ZXing's net48 BarcodeReader, which takes a camera Bitmap and does not load on net10.0;
        // ZXing's own decoder reads the image here, and the text goes to the dialog as ScanCommand hands on the scan's result.
        [Fact]
        public async Task QrCodeDecodedByZxingFillsTheSerialNumberField()
        {
            var dialog = OpenAddDialog();
            var pixels = new BarcodeWriterPixelData { Format = BarcodeFormat.QR_CODE, Options = { Width = 200, Height = 200 } }.Write("1111111");
            var text = new BarcodeReaderGeneric().Decode(new RGBLuminanceSource(pixels.Pixels, pixels.Width, pixels.Height, RGBLuminanceSource.BitmapFormat.BGRA32)).Text;

            dialog.ScannedSerialNumber(text);

            Assert.True(dialog.IsWirelessDevice);
            Assert.Equal("1111111", SerialField(dialog));
            Assert.Equal("1111111", dialog.SerialNumberString);
            Assert.NotNull(dialog.CurrentWirelessDeviceType);
            await dialog.CloseCommand();
        }

        [Fact]
        public async Task WithNoCameraTheScanStartsNoCaptureAndClosesWithoutAText()
        {
            var dialog = OpenAddDialog();
            // Made without its field initializer (the net48 reader above), then run as the navigation runs it.
            var scan = (ScanQrCodeDesktopViewModel)RuntimeHelpers.GetUninitializedObject(typeof(ScanQrCodeDesktopViewModel));
            await scan.Initialize();

            scan.ViewAppeared();
            await scan.CloseCommand();
            dialog.ScannedSerialNumber(null);

            Assert.False(scan.IsStarted);
            Assert.Equal("", SerialField(dialog));
        }

        [Fact]
        public void LanguageAndThemeChosenInTheSettingsDialogAreThereAtTheNextStart()
        {
            HeadlessSetup.StartApp();
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(new HeadlessSettings());
            var settings = (ApplicationSettingsDesktopViewModel)Mvx.IoCProvider.Resolve<IApplicationSettingsViewModel>();
            var language = (ComboBoxListItemModel)settings.SettingsGroup.Items[0];
            var theme = (ComboBoxListItemModel)settings.SettingsGroup.Items[1];
            language.SelectedItem = language.ComboBoxItems.Cast<Language>().Single(l => l.Shortcut == "it");
            theme.SelectedItem = ThemeColor.Light;

            settings.SaveConfigurationCommand();

            Assert.Equal("Light", Mvx.IoCProvider.Resolve<IThemeService>().LastUsedTheme);
            var next = (AppConfigurationDesktop)new HeadlessSettings().GetConfiguration();
            Assert.Equal("it", next.LanguageShortcut);
            Assert.Equal(ThemeColor.Light, next.Theme);
            Mvx.IoCProvider.RegisterSingleton<IAppConfigurationService>(new HeadlessSettings());
            var reopened = (ApplicationSettingsDesktopViewModel)Mvx.IoCProvider.Resolve<IApplicationSettingsViewModel>();
            Assert.Equal("it", reopened.StartingLanguage.Shortcut);
            Assert.Equal(ThemeColor.Light, ((ComboBoxListItemModel)reopened.SettingsGroup.Items[1]).SelectedItem);
        }
    }
}
