using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.Desktop.Converters;
using BrabeTia.Desktop.Services;
using BrabeTia.Desktop.Services.ThemeService;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Services;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Interfaces;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.Core;
using MvvmCross.IoC;
using MvvmCross.Presenters;
using MvvmCross.UI;
using MvvmCross.ViewModels;
using VALNOTEC.Config.Two.Core.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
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
using Xunit;

namespace Core.Tests
{
    /// <summary>A serial port that is never opened (the desktop's adapters need System.IO.Ports).</summary>
    internal class ClosedPort : IInformationSerialPortAdapter
    {
        public int WriteTimeout { get; set; }
        public int ReadTimeout { get; set; }
        public byte[] Read(int bytesToRead) => throw new System.InvalidOperationException("The port is closed.");
        public byte[] Read() => Read(0);
        public void Write(byte[] buffer) => Read(0);
        public void OpenPort() { }
        public void Close() { }
        public void Clear() { }
        public bool IsOpen => false;
        public bool IsOpening => false;
    }

    /// <summary>The theme colours, which the desktop reads from the window's resources: here no theme is loaded.</summary>
    internal class NoThemeColors : IColorService
    {
        public System.Drawing.Color GetColor(string resourceName) => System.Drawing.Color.Empty;
        public int GetColorId(int attributeId) => throw new System.NotSupportedException();
        public int GetColorId(string colorName) => throw new System.NotSupportedException();
        public string GetColorString(string resourceName) => throw new System.NotSupportedException();
        public string GetColorString(int attributeId) => throw new System.NotSupportedException();
    }

    /// <summary>Themes, which the desktop loads into the window's resources: here only the name is kept.</summary>
    internal class WindowlessThemes : IThemeService
    {
        public string LastUsedTheme { get; private set; }
        public bool LoadThemeResources(string themeName) => (LastUsedTheme = themeName) != null;
    }

    /// <summary>The desktop's Setup without its window: the same registrations, the test's presenter.</summary>
    internal class HeadlessSetup : MvxSetup, IMvxViewPresenter
    {
        public readonly List<IMvxViewModel> Shown = new List<IMvxViewModel>();
    private readonly ISerialPortAdapter port;
    private readonly IInformationSerialPortAdapter informationPort;

    /// <summary>The ports default to closed ones; a test hands in the panel stand-in.</summary>
    public HeadlessSetup(ISerialPortAdapter port = null, IInformationSerialPortAdapter informationPort = null)
    {
        this.port = port ?? new ClosedPort();
        this.informationPort = informationPort ?? new ClosedPort();
    }

    private static HeadlessSetup last;

    /// <summary>Starts the core app on a new container, as the desktop's App does.</summary>
    public static HeadlessSetup StartApp(ISerialPortAdapter port = null, IInformationSerialPortAdapter informationPort = null)
    {
        // The previous test's window closes: its main view model and pages leave the messenger, as the desktop's do.
        foreach (var shown in last?.Shown.OfType<System.IDisposable>().ToList() ?? new List<System.IDisposable>())
            shown.Dispose();
        MvxIoCProvider.Initialize();
        var setup = last = new HeadlessSetup(port, informationPort);
        setup.InitializePrimary();
        setup.InitializeSecondary();
        setup.Start();
        return setup;
    }

        public Task<bool> Show(MvxViewModelRequest request)
        {
            Shown.Add(((MvxViewModelInstanceRequest)request).ViewModelInstance);
            return Task.FromResult(true);
        }

        public Task<bool> Close(IMvxViewModel viewModel) => Task.FromResult(Shown.Remove(viewModel));

        protected override IMvxApplication CreateApp()
        {
            var ioc = Mvx.IoCProvider;
            ioc.RegisterType<IFileService, FileDesktopService>();
            ioc.RegisterType<IWindowsDialogService, WindowsDialogService>();
            ioc.RegisterType<ISystemPortsService, SystemPortsService>();
            ioc.RegisterType<ILanguageService, LanguageDesktopService>();
            ioc.RegisterType<IApplicationService, ApplicationDesktopService>();
            ioc.RegisterType<IColorService, NoThemeColors>();
            ioc.LazyConstructAndRegisterSingleton<IUpdateService, UpdateDesktopService>();
            ioc.LazyConstructAndRegisterSingleton<IDebugService, DebugService>();
            ioc.LazyConstructAndRegisterSingleton<ILoggerService, LoggerDesktopService>();
            ioc.LazyConstructAndRegisterSingleton<IAssetsService, AssetsDesktopService>();
            ioc.LazyConstructAndRegisterSingleton<IThemeService, WindowlessThemes>();
            ioc.LazyConstructAndRegisterSingleton<ISmartDeviceService, SmartDeviceService>();
            ioc.RegisterSingleton<IAppConfigurationService>(ServersTests.Settings());
            ioc.RegisterType<IThemeEditorViewModel, ThemeEditorViewModel>();
            ioc.RegisterType<IApplicationSettingsViewModel, ApplicationSettingsDesktopViewModel>();
            ioc.RegisterType<IConnectionSettingsViewModel, ConnectionSettingsDesktopViewModel>();
            ioc.RegisterType<ISaveConfigurationViewModel, SaveConfigurationDesktopViewModel>();
            ioc.RegisterType<IOpenConfigurationViewModel, OpenConfigurationDesktopViewModel>();
            ioc.RegisterType<IFirmwareUpdateViewModel, FirmwareUpdateDesktopViewModel>();
            ioc.RegisterType<IEventsHistoryViewModel, EventsHistoryDesktopViewModel>();
            ioc.RegisterType<IControlPanelLogViewModel, ControlPanelLogDesktopViewModel>();
            ioc.RegisterType<IReportIssueViewModel, ReportIssueDesktopViewModel>();
            ioc.RegisterType<IMigrationViewModel, MigrationDesktopViewModel>();
            ioc.RegisterType<ISmartHomeViewModel, SmartHomeDesktopViewModel>();
            // Internal to the desktop, so registered by name as its Setup does.
            var addZone = typeof(SmartHomeDesktopViewModel).Assembly.GetType("VALNOTEC.Config.Two.Desktop.ViewModels.AddZoneOrDeviceDialogDesktopViewModel");
            typeof(IMvxIoCProvider).GetMethod(nameof(IMvxIoCProvider.RegisterType))
                .MakeGenericMethod(typeof(IAddZoneOrDeviceDialogViewModel), addZone).Invoke(ioc, null);
            ioc.RegisterSingleton<IAddConnectionViewModel>(ioc.IoCConstruct<AddConnectionDesktopViewModel>());
            ioc.RegisterSingleton<ISerialPortAdapter>(port);
            ioc.RegisterSingleton<IInformationSerialPortAdapter>(informationPort);
            ioc.RegisterType<ISerialPortChecker, SerialPortChecker>();
            ioc.RegisterType<IMvxNativeVisibility, WpfVisibility>();
            ioc.RegisterSingleton<IMvxViewPresenter>(this);
            ioc.Resolve<ILoggerService>().Prepare();
            return new VALNOTEC.Config.Two.Core.App();
        }
    }

    /// <summary>The file dialogs: the test's choice of file.</summary>
    internal class ChosenFile : IWindowsDialogService
    {
        public string Path;
        public int Asked;
        public string GetPathToFileOpen(IEnumerable<string> filters, string defaultExt, string filePath = null) => ++Asked > 0 ? Path : null;
        public string GetPathToFileSave(IEnumerable<string> filters, string defaultExt, string filePath = null) => ++Asked > 0 ? Path : null;
    }

    /// <summary>
    /// The context an async void method of the program (MainViewModel.SetContent) is called on: the method reports its
    /// start and its end to it, as to the window's. Its continuations run on the test's context.
    /// </summary>
    internal class AsyncVoidCall : SynchronizationContext
    {
        private readonly SynchronizationContext test = Current;
        private int running;

        public bool Ended => Volatile.Read(ref running) == 0;
        public override void OperationStarted() => Interlocked.Increment(ref running);
        public override void OperationCompleted() => Interlocked.Decrement(ref running);
        public override void Post(SendOrPostCallback d, object state) => test.Post(d, state);

        public static AsyncVoidCall Start(System.Action call)
        {
            var started = new AsyncVoidCall();
            SetSynchronizationContext(started);
            try { call(); } finally { SetSynchronizationContext(started.test); }
            return started;
        }
    }

    /// <summary>The desktop settings with the main window's placement left out (WPF does not run here).</summary>
    internal class HeadlessSettings : AppConfigurationDesktopService
    {
        public HeadlessSettings() : base(new FileDesktopService(), new JsonSerializeService()) { }
        public override void PrepareConfiguration() { }
    }
}
