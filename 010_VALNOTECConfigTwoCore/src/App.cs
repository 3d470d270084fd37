/*
 * Sets up the MvvmCross application: it registers services and data objects in the IoC container,
 * installs a process-wide handler for unhandled exceptions, and opens MainViewModel as the first
 * screen through AppStart.
 */
using GaltaLio.Services;
using GaltaLio.Services.LogService;
using GaltaLio.Services.MonitorState;
using GaltaLio.Tcl;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using MvvmCross.IoC;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using NLog;
using System;
using System.Threading.Tasks;
using IMessenger = MvvmCross.Plugin.Messenger.IMvxMessenger;
using MvxMessengerHub = MvvmCross.Plugin.Messenger.MvxMessengerHub;

namespace VALNOTEC.Config.Two.Core
{
    using GaltaLio.DataContext;
    using GaltaLio.Domain.Device;
    using GaltaLio.Resources;
    using VALNOTEC.Config.Two.Core.Models;
    using VALNOTEC.Config.Two.Core.ViewModels;
    using MvvmCross;
    using System.Reflection;

    public class App : MvxApplication
    {
        public App()
        {
            // The handler is attached in the constructor, so it is active before Initialize starts
            // resolving and registering types.
            AppDomain.CurrentDomain.UnhandledException += CurrentDomain_UnhandledException;
        }

        public override void Initialize()
        {
            // Scans the assembly that holds DeviceService, and registers every creatable type
            // whose name ends in "Service" under each interface it implements. Each one is built
            // on first resolve.
            CreatableTypes(typeof(DeviceService).Assembly).EndingWith("Service").AsInterfaces().RegisterAsLazySingleton();

            Mvx.IoCProvider.RegisterSingleton<IMessenger>(() => new MvxMessengerHub());
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IMvxNavigationService, Services.NavigationService>();

            // DataContext is built right away, unlike the lazy registrations around it.
            Mvx.IoCProvider.ConstructAndRegisterSingleton<IDataContext, DataContext>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<GaltaLio.DataContext.IObservableDevice, CpxObservableDevice>();

            // RegisterType gives a new instance on every Resolve, so each HistoryParser gets its
            // own MonitorState.
            Mvx.IoCProvider.RegisterType<IMonitorState, MonitorState>();
            Mvx.IoCProvider.RegisterType<ITclService, TclService>();
            Mvx.IoCProvider.RegisterType<ILogService, LogService>();
            Mvx.IoCProvider.LazyConstructAndRegisterSingleton<IConfigurationService, ConfigurationService>();

            RegisterCustomAppStart<AppStart>();
        }

        private void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs eargs)
        {
            var ex = eargs.ExceptionObject as Exception;
            string message = $"Sender: {ex.Source}\nTarget site: {ex.TargetSite}\n" +
                    $"Inner exception: {ex.GetType().FullName}\n" +
                    $"Message: {ex.Message}\n\nStack trace: \n{ex.StackTrace}";

            // The details are logged before the report window opens and the process exits with
            // code -1.
            Logger nlog = LogManager.GetCurrentClassLogger();
            nlog.Fatal(message);

            Mvx.IoCProvider.Resolve<IApplicationService>().ShowReportWindow();
            Environment.Exit(-1);
        }
    }

    public class AppStart : MvxAppStart
    {
        public AppStart(IMvxApplication app, IMvxNavigationService mvxNavigationService) : base(app, mvxNavigationService)
        {
        }

        protected override Task NavigateToFirstViewModel(object hint = null)
        {
            return NavigationService.Navigate<MainViewModel>();
        }
    }
}
