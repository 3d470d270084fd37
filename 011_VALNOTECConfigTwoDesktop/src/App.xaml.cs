/*
 * Routes a file passed on the command line to the matching part of the app once the application
 * first becomes active. The WPF startup handler stores the process arguments in MainWindowHelper,
 * and OnActivated reads them later, when IoC registrations and navigation are available. Only the
 * first argument's extension is inspected: configuration files are announced through the
 * messenger, firmware files open the firmware update screen, and event history files open and
 * import into the history view.
 */
using System;
using System.Windows;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using VALNOTEC.Config.Two.Desktop.Messages;
using VALNOTEC.Config.Two.Desktop.Services;
using VALNOTEC.Config.Two.Desktop.Services.DebugService;
using VALNOTEC.Config.Two.Desktop.Services.UpdateService;
using VALNOTEC.Config.Two.Desktop.SerialPort;
using VALNOTEC.Config.Two.Desktop.Utils;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.EventsHistoryViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.OthersViewModels.InfoViewModels;
using GaltaLio.Utils;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;
using NLog;
using GaltaLio.Models;
using BrabeTia.MvvmApp.Services;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.ControlPanelStatusViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using SystemPortsService = VALNOTEC.Config.Two.Desktop.Services.SystemPortsService;

namespace VALNOTEC.Config.Two.Desktop
{
    public partial class App : MvxApplication
    {
        /// <summary>
        /// Set after the first activation whether or not arguments were present, so argument
        /// handling never runs on later activations.
        /// </summary>
        private bool _setupComplete;

        public App()
        {
            Timer.SetTime(DateTime.Now);
        }

        protected override void OnActivated(EventArgs e)
        {
            if (!_setupComplete)
            {
                // Filled by MvxApplication_Startup, which the Startup event raises before any
                // window is activated.
                var args = MainWindowHelper.StartupArgs;
                LogManager.GetCurrentClassLogger().Info("Arguments: " + string.Join(" ", args));

                if (args.Length != 0)
                {
                    var fileExtension = Mvx.IoCProvider.Resolve<IFileService>().GetExtensionFromPath(args[0]);
                    var navigationService = Mvx.IoCProvider.Resolve<IMvxNavigationService>();

                    switch (fileExtension)
                    {
                        // Log files are accepted but trigger no action.
                        case FileExtension.Log:
                            break;

                        // Configuration-type files are not opened here; the message carries all
                        // arguments and the extension, and subscribers do the loading.
                        case FileExtension.Emi:
                        case FileExtension.Cmi:
                        case FileExtension.Tmp:
                            Mvx.IoCProvider.Resolve<IMvxMessenger>()
                                .Publish(new LoadConfigFromArgsMessage(this, args, fileExtension));
                            break;

                        case FileExtension.Efi:
                        case FileExtension.Efi2:
                        case FileExtension.Efiz:
                            // IFirmwareUpdateViewModel is registered with RegisterType, so this
                            // gets a fresh instance; if it is not the desktop type, the file is
                            // silently ignored.
                            if (Mvx.IoCProvider.Resolve<IFirmwareUpdateViewModel>() is
                                FirmwareUpdateDesktopViewModel firmwareUpdate)
                            {
                                // The path is set before navigation so the screen already has the
                                // file when it is shown.
                                firmwareUpdate.FilePath = args[0];
                                navigationService.Navigate(firmwareUpdate);
                            }

                            break;

                        case FileExtension.Csv:
                        case FileExtension.Elg:
                            if (Mvx.IoCProvider.Resolve<IEventsHistoryViewModel>() is EventsHistoryDesktopViewModel
                                historyWindow)
                            {
                                // Navigation happens first, and the import is then queued on the
                                // main thread so it runs against the view model that was just
                                // navigated to.
                                navigationService.Navigate(historyWindow);

                                Mvx.IoCProvider.Resolve<MvvmCross.Base.IMvxMainThreadAsyncDispatcher>()
                                    .ExecuteOnMainThreadAsync(async () => await historyWindow.ImportFromFile(args[0]),
                                        true);
                            }
                            break;
                    }
                }
                
                _setupComplete = true;
            }

            base.OnActivated(e);
        }

        private void MvxApplication_Startup(object sender, StartupEventArgs e)
        {
            MainWindowHelper.StartupArgs = e.Args;
        }
    }
}
