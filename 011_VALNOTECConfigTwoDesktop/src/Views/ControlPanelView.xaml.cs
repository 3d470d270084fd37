/*
 * Restores the control panel window's position, size and left-pane splitter sizes from the shared
 * desktop configuration when it loads. It writes them back both when it closes and whenever a
 * PrepareAppConfigurationMessage arrives. Closing is guarded: while a connection is started and
 * file logging is on, OnClosing cancels the close and queues a No/Yes dialog. After the window has
 * closed, the view model's close command is awaited, WindowHelper.ControlPanelOpened is cleared
 * and a CloseWindowMessage is published.
 */
using System;
using System.ComponentModel;
using System.Threading.Tasks;
using System.Windows;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Messages;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.ControlPanelStatusViewModels;
using MaterialDesignThemes.Wpf;
using MvvmCross;
using MvvmCross.Navigation;
using GaltaLio.Services;
using MvvmCross.Plugin.Messenger;
using MvvmCross.Views;
using MvvmCross.WeakSubscription;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class ControlPanelView
    {
        /// <summary>
        /// Set only after the user answers No, so the next OnClosing passes straight through
        /// instead of asking again.
        /// </summary>
        private bool _closeWindow;
        private readonly IAppConfigurationService _appConfigurationService;

        /// <summary>
        /// Runs on the UI thread, queued from OnClosing. Only a No result closes the window; any
        /// other result leaves it open.
        /// </summary>
        private async Task AskStopEventListening(CancelEventArgs e)
        {
            var nav = Mvx.IoCProvider.Resolve<IMvxNavigationService>();
            var vm = DialogAssistant.AskUser(DialogType.BTNoYes, viewModel: ViewModel);

            if (await nav.Navigate<DialogResult>(vm) == BrabeTia.MvvmApp.Utils.DialogResult.No)
            {
                // Must be set before Close runs, otherwise OnClosing would cancel the close again
                // and show a second dialog.
                _closeWindow = true;
                // Close is queued at Background priority rather than called here, so it runs only
                // after the dispatcher has finished the work already queued at higher priority.
                Dispatcher?.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new Action(Close)
                );
            }
        }
        public ControlPanelView()
        {
            InitializeComponent();
            DialogHost = RootDialog;

            _appConfigurationService = Mvx.IoCProvider.GetSingleton<IAppConfigurationService>();

            Closed           += ControlPanelStateView_Closed;
            Loaded           += ControlPanelView_Loaded;
            SplitterColumns.DragCompleted += OnColumnsSplitter;
            SizeChanged += OnColumnsSplitter;
            // A strong reference keeps the handler registered without the returned subscription
            // token being stored.
            _messenger.Subscribe<PrepareAppConfigurationMessage>(PrepareConfiguration, MvxReference.Strong);

        }

        /// <summary>
        /// Lets the left column grow until the window keeps 60 px on the right and 300 px beside
        /// the splitter. Example: window 1200 wide, grid 1180, splitter 5: min(1180, 1140) − 5 −
        /// 300 = 835, so the left column ranges from 240 to 835.
        /// </summary>
        private void OnColumnsSplitter(object sender, RoutedEventArgs e)
        {
            try
            {
                var minWidthToRight = 60.0;

                RootColumnLeft.MinWidth = 240.0;
                RootColumnLeft.MaxWidth = Math.Min(RootGrid.ActualWidth, ActualWidth - minWidthToRight) - SplitterColumns.ActualWidth - 300.0;


            }
            catch
            {
                // If assigning the limits throws, the column falls back to a 0 to 240 range.
                RootColumnLeft.MinWidth = 0.0;
                RootColumnLeft.MaxWidth = 240.0;
            }

        }

        private void PrepareConfiguration(PrepareAppConfigurationMessage message)
        {
            // A null configuration is skipped; otherwise the layout is written into the message's
            // configuration object in place.
            var configurationDesktop = (AppConfigurationDesktop)message.Configuration;
            if (configurationDesktop != null)
                SaveConfig(configurationDesktop);
        }

        private void LoadConfig()
        {
            var configurationDesktop = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            if (configurationDesktop == null) return;

            // The saved bounds are applied only if the saved top-left corner, truncated to int,
            // lies on a currently connected screen, so a window saved on a monitor that is gone
            // does not reopen off-screen. The splitter sizes below are restored in either case.
            var inRange = false;
            var screens = System.Windows.Forms.Screen.AllScreens;
            foreach (var screen in screens)
            {
                if (screen.Bounds.Contains((int)configurationDesktop.MonitorWindowLeft, (int)configurationDesktop.MonitorWindowTop))
                {
                    inRange = true;
                    break;
                }
            }

            if (inRange)
            {
                Left = configurationDesktop.MonitorWindowLeft;
                Top = configurationDesktop.MonitorWindowTop;
                Width = configurationDesktop.MonitorWindowWidth;
                Height = configurationDesktop.MonitorWindowHeight;
                WindowState = configurationDesktop.MonitorWindowMaximized ? WindowState.Maximized : WindowState.Normal;
            }
            RootColumnLeft.Width = new GridLength(configurationDesktop.MonitorSplitterColumnsWidth);
            RootColumnLeftRowTop.Height = new GridLength(configurationDesktop.MonitorSplitterRowsHeight);
        }

        private void SaveConfig(AppConfigurationDesktop configurationDesktop)
        {
            configurationDesktop.MonitorWindowLeft        = Left;
            configurationDesktop.MonitorWindowTop         = Top;
            configurationDesktop.MonitorWindowWidth       = Width;
            configurationDesktop.MonitorWindowHeight      = Height;
            configurationDesktop.MonitorWindowMaximized   = WindowState == WindowState.Maximized;
            // The rendered splitter sizes are stored, and LoadConfig turns them back into fixed
            // pixel GridLengths.
            configurationDesktop.MonitorSplitterColumnsWidth = RootColumnLeft.ActualWidth;
            configurationDesktop.MonitorSplitterRowsHeight = RootColumnLeftRowTop.ActualHeight;
        }

        #region EventHandlers

        private void ControlPanelView_Loaded(object sender, RoutedEventArgs e)
        {
            LoadConfig();

            WindowHelper.ControlPanelOpened = true;

            var vm = DataContext as ControlPanelViewModel;
            vm.Closing += () => Close();

        }

        private async void ControlPanelStateView_Closed(object sender, EventArgs e)
        {

            // Updates only the configuration object held by the service; nothing is written out
            // here.
            SaveConfig(_appConfigurationService.GetConfiguration() as AppConfigurationDesktop);

            // Awaited before the flag is cleared and the close is announced, so listeners of
            // CloseWindowMessage run after the view model has closed.
            await(DataContext as ControlPanelViewModel).CloseCommand();

            WindowHelper.ControlPanelOpened = false;

            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new CloseWindowMessage(this, this));
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            var vm = ViewModel as ControlPanelViewModel;
            var logViewModel = vm?.LogViewModel as ControlPanelLogDesktopViewModel;

            // Closes at once when the user already confirmed, when file logging is off, or when no
            // connection is started. A missing view model, or a log view model of another type,
            // makes that test false, and the user is asked.
            if (_closeWindow || logViewModel?.IsFileLogging == false || vm?.IsConnectionStarted == false)
            {
                base.OnClosing(e);
            }
            else
            {
                // OnClosing cannot await, so the close is cancelled now and the dialog is queued
                // to run after this handler returns.
                e.Cancel = true;
                Dispatcher.BeginInvoke(new Action(async () => await AskStopEventListening(e)));
            }
        }

        #endregion EventHandlers
    }
}
