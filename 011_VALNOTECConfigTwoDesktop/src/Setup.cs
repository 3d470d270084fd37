/*
 * Configures the MvvmCross WPF host: it restores the saved window placement and language,
 * registers desktop services and view models in the IoC container, maps dialog view models to
 * their views and builds the presenter. The constructor restores the window before MvvmCross
 * starts, using the first open window of the WPF application. CreateApp then runs Initialize,
 * which registers services before view models, and only afterwards prepares logging, because the
 * logger service is registered during Initialize. The app configuration service built in the
 * constructor is later registered as a singleton so the rest of the app shares that same instance.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using BrabeTia.Desktop.Converters;
using BrabeTia.Desktop.Services;
using BrabeTia.Desktop.Services.ThemeService;
using BrabeTia.MvvmApp.Services;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Presenters;
using VALNOTEC.Config.Two.Desktop.Services;
using VALNOTEC.Config.Two.Desktop.Services.DebugService;
using VALNOTEC.Config.Two.Desktop.Services.UpdateService;
using VALNOTEC.Config.Two.Desktop.SerialPort;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.ControlPanelStatusViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.EventsHistoryViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.ConfigurationViewModels.NewConfigurationViewModels.ImportViews;
using VALNOTEC.Config.Two.Desktop.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using VALNOTEC.Config.Two.Desktop.ViewModels.OthersViewModels.InfoViewModels;
using GaltaLio.Interfaces;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.IoC;
using MvvmCross.Platforms.Wpf.Core;
using MvvmCross.Platforms.Wpf.Presenters;
using MvvmCross.UI;
using MvvmCross.ViewModels;
using MvvmCross.Views;
using NLog;

namespace VALNOTEC.Config.Two.Desktop
{
    public class Setup : MvxWpfSetup
    {
        private readonly Logger _logger;
        /// <summary>
        /// Created in InitializeAppConfiguration and registered as a singleton in RegisterServices,
        /// so it must be set before CreateApp runs.
        /// </summary>
        private IAppConfigurationService _appConfigurationService;

        public Setup()
        {
            _logger = LogManager.GetCurrentClassLogger();
            InitializeAppConfiguration();
        }

        /// <summary>
        /// Adds the assembly containing ThemeEditorViewModel to the default list so MvvmCross also
        /// discovers view models from that library.
        /// </summary>
        public override IEnumerable<Assembly> GetViewModelAssemblies()
        {
            var assemblies = new List<Assembly>();

            assemblies.AddRange(base.GetViewModelAssemblies());
            assemblies.Add(typeof(ThemeEditorViewModel).Assembly);
            return assemblies.ToArray();
        }

        protected override IMvxApplication CreateApp()
        {
            Initialize();
            InitializeNLog();

            return new Core.App();
        }

        /// <summary>
        /// Explicit view model to view pairs are added on top of the default lookup; these dialog
        /// types get their views from this table.
        /// </summary>
        protected override IMvxViewsContainer InitializeViewLookup(IDictionary<Type, Type> viewModelViewLookup)
        {
            var container = base.InitializeViewLookup(viewModelViewLookup);

            var typeToTypeLookup = new Dictionary<Type, Type>
            {
                [typeof(ConfirmationDialogViewModel)] = typeof(Views.ConfirmationDialogView),
                [typeof(CustomValueDialogViewModel)] = typeof(Views.CustomValueDialogView),
                [typeof(InfoDialogViewModel)] = typeof(Views.InfoDialogView),
                [typeof(NewApplicationVersionDialogViewModel)] = typeof(Views.NewApplicationVersionDialogView),
                [typeof(PasswordDialogViewModel)] = typeof(Views.PasswordDialogView),
                [typeof(ProgressDialogViewModel)] = typeof(Views.ProgressDialogView),
                [typeof(RemoveItemsDialogViewModel)] = typeof(Views.RemoveItemsDialogView),
                [typeof(WaitingDialogViewModel)] = typeof(Views.WaitingDialogView),
                [typeof(SearchViewModel)] = typeof(Views.SearchView),
                [typeof(SavingWirelessSettingsDialogViewModel)] = typeof(Views.SavingWirelessSettingsDialogView)
            };

            container.AddAll(typeToTypeLookup);
            return container;
        }

        protected override IMvxWpfViewPresenter CreateViewPresenter(ContentControl root)
        {
            var parameters = new Dictionary<string, object>
            {
                ["control"] = root
            };

            // The root content control is passed as the constructor argument named "control", and
            // the presenter is registered as a singleton so later resolves return this same
            // instance.
            var presenter = Mvx.IoCProvider.IoCConstruct<Presenter>(parameters);

            Mvx.IoCProvider.RegisterSingleton<IMvxWpfViewPresenter>(presenter);

            return presenter;
        }

        public void Initialize()
        {
            RegisterServices();
            RegisterViewModels();

            // Lazy singletons are built on first resolve and then shared, so every consumer uses
            // the same serial port adapter.
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<ISerialPortAdapter, Desktop.SerialPort.SerialPortAdapter>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IInformationSerialPortAdapter, InformationPortSerialPortAdapter>();
            Mvx.IoCProvider.RegisterType<ISerialPortChecker, SerialPortChecker>();
            Mvx.IoCProvider.RegisterType<IMvxNativeVisibility, WpfVisibility>();
        }

        /// <summary>
        /// If the stored configuration is not the desktop type, the method returns early and
        /// neither window placement nor language is changed.
        /// </summary>
        private void InitializeAppConfiguration()
        {
            _appConfigurationService = new AppConfigurationDesktopService(new FileDesktopService(), new JsonSerializeService());
            var languageDesktopService = new LanguageDesktopService();

            if (!(_appConfigurationService.GetConfiguration() is AppConfigurationDesktop appConfiguration))
                return;

            // Requires at least one window to exist already, since the first window in the
            // collection is the one that gets resized.
            var window = System.Windows.Application.Current.Windows[0];

            var wasSet = false;

            // The saved top-left corner, truncated to whole pixels, must fall inside some screen's
            // bounds; for example, a saved point of (2500, 100) with a single 1920x1080 screen
            // matches none, so the defaults below are used.
            foreach (var screen in Screen.AllScreens)
            {
                if (!screen.Bounds.Contains((int)appConfiguration.WindowLeft, (int)appConfiguration.WindowTop)) continue;

                wasSet = true;
                break;
            }

            if (wasSet)
            {
                window.Left = appConfiguration.WindowLeft;
                window.Top = appConfiguration.WindowTop;
                window.Width = appConfiguration.WindowWidth;
                window.Height = appConfiguration.WindowHeight;
                window.WindowState = appConfiguration.WindowMaximized ? WindowState.Maximized : WindowState.Normal;
            }
            else
            {
                // Fallback placement comes from the base configuration, and the window is forced
                // to Normal state instead of restoring the saved maximized flag.
                var appConfiguration2 = ((AppConfigurationBaseService)_appConfigurationService).GetBaseConfiguration() as AppConfigurationDesktop;

                window.Left = appConfiguration2.WindowLeft;
                window.Top = appConfiguration2.WindowTop;
                window.Width = appConfiguration2.WindowWidth;
                window.Height = appConfiguration2.WindowHeight;
                window.WindowState = WindowState.Normal;
            }

            try
            {
                // The saved language is applied in both branches; a failure is only logged, so
                // startup continues in the current language.
                languageDesktopService.SetLanguage(appConfiguration.LanguageShortcut);
            }
            catch (Exception e)
            {
                _logger.Error($"Can not change language {e}");
            }
        }

        private void RegisterViewModels()
        {
            // RegisterType returns a new instance on every resolve, so these view models keep no
            // state between navigations.
            Mvx.IoCProvider.RegisterType<IThemeEditorViewModel, ThemeEditorViewModel>();
            Mvx.IoCProvider.RegisterType<IApplicationSettingsViewModel, ApplicationSettingsDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IConnectionSettingsViewModel, ConnectionSettingsDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<ISaveConfigurationViewModel, SaveConfigurationDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IOpenConfigurationViewModel, OpenConfigurationDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IFirmwareUpdateViewModel, FirmwareUpdateDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IEventsHistoryViewModel, EventsHistoryDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IControlPanelLogViewModel, ControlPanelLogDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IControlPanelLogViewModel, ControlPanelLogDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IReportIssueViewModel, ReportIssueDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IMigrationViewModel, MigrationDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<ISmartHomeViewModel, SmartHomeDesktopViewModel>();
            Mvx.IoCProvider.RegisterType<IAddZoneOrDeviceDialogViewModel, AddZoneOrDeviceDialogDesktopViewModel>();

            // Constructed immediately rather than lazily, so its constructor dependencies are
            // resolved now; that is why RegisterServices runs before this method.
            var addConnectionViewModel = Mvx.IoCProvider.IoCConstruct<AddConnectionDesktopViewModel>();
            Mvx.IoCProvider.RegisterSingleton<IAddConnectionViewModel>(addConnectionViewModel);
        }

        private void RegisterServices()
        {
            Mvx.IoCProvider.RegisterType<IFileService, FileDesktopService>();
            Mvx.IoCProvider.RegisterType<IWindowsDialogService, WindowsDialogService>();
            Mvx.IoCProvider.RegisterType<ISystemPortsService, Desktop.Services.SystemPortsService>();
            Mvx.IoCProvider.RegisterType<ILanguageService, LanguageDesktopService>();
            Mvx.IoCProvider.RegisterType<IApplicationService, ApplicationDesktopService>();
            Mvx.IoCProvider.RegisterType<IColorService, ColorDesktopService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IUpdateService, UpdateDesktopService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IDebugService, DebugService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<ILoggerService, LoggerDesktopService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IAssetsService, AssetsDesktopService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IThemeService, ThemeService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<ISmartDeviceService, SmartDeviceService>();

            // Registers the instance built in the constructor, so services resolving
            // IAppConfigurationService see the configuration already read at startup.
            Mvx.IoCProvider.RegisterSingleton(_appConfigurationService);
        }

        private void InitializeNLog()
        {
            // Resolving here constructs the lazily registered logger service for the first time,
            // so this must follow Initialize.
            Mvx.IoCProvider.Resolve<ILoggerService>().Prepare();
        }
    }
}
