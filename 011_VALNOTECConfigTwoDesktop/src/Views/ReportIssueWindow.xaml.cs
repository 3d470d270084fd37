using VALNOTEC.Config.Two.Desktop.ViewModels.OthersViewModels.InfoViewModels;
using VALNOTEC.Config.Two.Views;
using BrabeTia.Desktop.Services;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HttpService;
using GaltaLio.Utils.Logger;
using GaltaLio.Utils.Logger.Logger;
using GaltaLio.Utils.Logger.LogMessages;
using GaltaLio.DataContext;
using MvvmCross;
using System.Windows;

namespace VALNOTEC.Config.Two.Desktop.Views
{
    /// <summary>
    /// Interaction logic for ReportIssueWindow.xaml
    /// </summary>
    public partial class ReportIssueWindow : Window
    {
        public ReportIssueWindow()
        {
            IFileService fileService = Mvx.IoCProvider.Resolve<IFileService>();
            IHttpService httpService = Mvx.IoCProvider.Resolve<IHttpService>();
            IWindowsDialogService windowsDialogService = Mvx.IoCProvider.Resolve<IWindowsDialogService>();
            ILoggerService loggerService = Mvx.IoCProvider.Resolve<ILoggerService>();
            IDeviceService deviceService = Mvx.IoCProvider.Resolve<IDeviceService>();

            // The null is the EMI service, which this window leaves unsupplied (an error report
            // offers no configuration), and the final argument hands the window's own Close to the
            // view model so it can end the dialog.
            ReportIssueDesktopViewModel reportIssueViewModel = new ReportIssueDesktopViewModel(null, fileService, httpService, loggerService, Mvx.IoCProvider.Resolve<IDataContext>(), deviceService, windowsDialogService, true, Close)
            {
                Title = Resource.ApplicationError
            };
            // The view model is wrapped in its view before InitializeComponent, so the XAML
            // bindings find the DataContext already set when they are first evaluated.
            DataContext = new ReportIssueDesktopView { ViewModel = reportIssueViewModel };
            InitializeComponent();
        }
    }
}
