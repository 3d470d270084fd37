/*
 * Opens the desktop QR scanner dialog and passes the text it returns to the shared
 * add-zone-or-device logic as a scanned serial number.
 */
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using GaltaLio.DataContext;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    internal class AddZoneOrDeviceDialogDesktopViewModel : AddZoneOrDeviceDialogBaseViewModel
    {
        public AddZoneOrDeviceDialogDesktopViewModel(IInputService inputService, IWiredOutputService wiredOutputService, ISmartTagService smartTagService, IWirelessDeviceService wirelessDeviceService, IDataContext context, IRemoteControllerService remoteControllerService) : base(inputService, wiredOutputService, smartTagService, wirelessDeviceService, context, remoteControllerService)
        {
        }

        public async void ScanCommand()
        {
            // The scanner view model is built through the IoC container so its dependencies are
            // injected; the awaited navigation gives back the string result that the scanner
            // dialog closes with.
            ScanQrCodeDesktopViewModel viewModel = Mvx.IoCProvider.IoCConstruct<ScanQrCodeDesktopViewModel>();
            string result = await _navigationService.Navigate<string>(viewModel);
            ScannedSerialNumber(result);
        }
    }
}
