/*
 * Hosts the device-state dialog built from the status, devices and log child view models, and runs
 * the monitoring connection. StartConnectionCommand checks the connection type and port, publishes
 * StartListeningMessage, and starts IMonitorService listening on a worker task. It passes three
 * callbacks that forward events and log entries through the messenger and count raw data arrivals.
 * Every shown stop path goes through StopConnection, which publishes StoppedListeningMessage so
 * the status panel halts its timer. A 5-second timer watches for data that arrives without any
 * decoded event, and then asks the user for a device code that becomes the service's decryption
 * code.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Timers;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using SelriRix.Core.Messages.ControlPanelStateMessages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.Base;
using MvvmCross.Commands;
using GaltaLio.Resources;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using MvvmCross.ViewModels;
using BrabeTia.MvvmApp.Clients;
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ControlPanelViewModel : BaseDialogViewModel
    {
        private ControlPanelStatusViewModel _statusViewModel;

        public ControlPanelStatusViewModel StatusViewModel
        {
            get { return _statusViewModel; }
            set { SetProperty(ref _statusViewModel, value); }
        }

        private ControlPanelDevicesViewModel _devicesViewModel;

        public ControlPanelDevicesViewModel DevicesViewModel
        {
            get { return _devicesViewModel; }
            set { SetProperty(ref _devicesViewModel, value); }
        }

        private IControlPanelLogViewModel _logViewModel;

        public IControlPanelLogViewModel LogViewModel
        {
            get { return _logViewModel; }
            set { SetProperty(ref _logViewModel, value); }
        }

        private bool _isConnectionStarted;

        public bool IsConnectionStarted
        {
            get { return _isConnectionStarted; }
            set { SetProperty(ref _isConnectionStarted, value); }
        }

        private string _windowTitle;

        public string WindowTitle
        {
            get { return _windowTitle; }
            set { SetProperty(ref _windowTitle, value); }
        }

        public override string Title => Resource.DeviceState;

        private readonly IMonitorService _monitorService;
        private readonly ISerialPortChecker _serialPortChecker;
        private readonly IAppConfigurationService _appConfigurationService;
        /// <summary>
        /// Set by a deliberate stop or close. It lets TryStartConnection swallow one exception from
        /// the listening task instead of reporting it.
        /// </summary>
        private bool _ignoreNextConnectionException;
        /// <summary>
        /// Incremented by OnGetData; compared against 3 by the encryption check and reset after
        /// each code prompt.
        /// </summary>
        private int _receivedDataCounter;
        private bool _receivedAnyEvent;
        /// <summary>
        /// Prevents a second code dialog while one is already open, since the timer keeps firing
        /// during the await.
        /// </summary>
        private bool _isGettingFirmwareUpdateCode;
        private readonly Timer _checkIfMonitorIsEncryptedTimer;
        private readonly int CheckMonitorIsEncryptedTimeout = 5000;


        public ControlPanelViewModel(IMonitorService monitorService, ISerialPortChecker serialPortChecker, IAppConfigurationService appConfigurationService)
        {
            _monitorService = monitorService;
            _serialPortChecker = serialPortChecker;
            _appConfigurationService = appConfigurationService;

            // The child view models are built here but only shown when
            // ShowInitialViewModelsCommand runs.
            StatusViewModel = Mvx.IoCProvider.IoCConstruct<ControlPanelStatusViewModel>();
            LogViewModel = Mvx.IoCProvider.Resolve<IControlPanelLogViewModel>();
            // Errors from the log view are shown without the connection button.
            LogViewModel.ActionDisplayError = (msg) => ShowErrorDialog(msg,false);

            DevicesViewModel = Mvx.IoCProvider.IoCConstruct<ControlPanelDevicesViewModel>();

            ShowInitialViewModelsCommand = new MvxAsyncCommand(ShowInitialViewModels);

            WindowTitle = $"{Resource.DeviceState} - {Constants.AppName}";

            // A timer created this way starts disabled; StartConnectionCommand enables it and
            // StopConnection disables it.
            _checkIfMonitorIsEncryptedTimer = new Timer();
            _checkIfMonitorIsEncryptedTimer.Elapsed += CheckIfMonitorIsEncrypted;
            _checkIfMonitorIsEncryptedTimer.Interval = CheckMonitorIsEncryptedTimeout;

            _subscriptionTokens.Add(_messenger.Subscribe<StopListeningMessage>(ForceStopListening));
        }


        public event Action Closing;

        public IMvxAsyncCommand ShowInitialViewModelsCommand { get; }

        public override async Task Initialize()
        {
            await base.Initialize();

            // Opening the dialog starts a connection immediately.
            StartConnectionCommand();
        }


        public void StartConnectionCommand()
        {
            // The guards run in order and return before any state changes. If one fails, no
            // StartListeningMessage is published and the timer stays off.
            if (IsConnectionStarted)
            {
                return;
            }

            if (_appConfigurationService.GetConnectionType() == ConnectionType.OsmServer)
            {
                ShowErrorDialog(Resource.MonitorOsmServerConnectionNotSupported);
                return;
            }

            if (_serialPortChecker.IsMonitoringPortInUse)
            {
                ShowErrorDialog(Resource.DeviceIsOccupied);
                return;
            }

            // The flag is set before the worker task is launched, so a repeated call returns early
            // at the first guard.
            IsConnectionStarted = true;
            DevicesViewModel.Clear();

            _messenger.Publish(new StartListeningMessage(this));

            // The task is not awaited; TryStartConnection handles its own exceptions and shows
            // dialogs itself.
            Task.Run(TryStartConnection);

            _receivedAnyEvent = false;
            _receivedDataCounter = 0;
            _checkIfMonitorIsEncryptedTimer.Enabled = true;
        }


        private async Task ShowInitialViewModels()
        {
            // The three child views are navigated to concurrently, and the command completes when
            // all three do.
            await Task.WhenAll(new List<Task>() {
                _navigationService.Navigate(StatusViewModel),
                _navigationService.Navigate(DevicesViewModel),
                _navigationService.Navigate((BaseViewModel)LogViewModel) });
        }

        private void TryStartConnection()
        {
            try
            {
                _monitorService.StartListening(OnEventReceived, OnLogReceived, OnGetData); //set callbacks
            }
            catch (SerialPortException ex)
            {
                _logger.Error($"Cannot start connection on selected port {ex}");
                StopConnection();
                ShowErrorDialog(Resource.PortConnectionFailed);
            }
            catch (NotSupportedDeviceException ex)
            {
                _logger.Error($"Device is not supported {ex}");
                StopConnection();
                ShowErrorDialog(Resource.DeviceIsNotSupported, false);
            }
            catch (Exception ex)
            {
                // An exception is swallowed only once, and only if a deliberate stop set the flag
                // and the connection is no longer marked started. Any other failure is logged,
                // stops the connection and shows a dialog.
                if (_ignoreNextConnectionException && !IsConnectionStarted)
                {
                    _ignoreNextConnectionException = false;
                    return;
                }

                _logger.Error($"Problem with starting monitoring center {ex}");

                StopConnection();

                System.Threading.Thread.Sleep(100);
                ShowErrorDialog(Resource.ProblemWithStaringMonitoringCenter);
            }
        }

        public void StopConnectionCommand()
        {
            _ignoreNextConnectionException = true;
            StopConnection();
        }

        private void ForceStopListening(StopListeningMessage message)
        {
            StopConnection();
        }

        /// <summary>
        /// Local state is reset and StoppedListeningMessage is published before the service is
        /// stopped, so listeners are notified even if StopListening throws. A failure there is only
        /// logged unless showErrors is true.
        /// </summary>
        private void StopConnection(bool showErrors = false)
        {
            StatusViewModel.MessageDifferenceVisibility = false;
            IsConnectionStarted = false;
            _checkIfMonitorIsEncryptedTimer.Enabled = false;

            _messenger.Publish(new StoppedListeningMessage(this));

            try
            {
                _monitorService.StopListening();
            }
            catch (Exception ex)
            {
                _logger.Error($"Problem with stopping monitoring center {ex}");
                if (showErrors)
                {
                    ShowErrorDialog(Resource.ConnectionFailed);
                }
            }
        }

        public override async Task CloseCommand()
        {
            // Runs on the main thread: stop and cancel first, then close the view. Closing is
            // raised only after navigation has finished closing it.
            await Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>()
                .ExecuteOnMainThreadAsync(async () =>
                {
                    _ignoreNextConnectionException = true;
                    StopConnection();

                    TokenSource?.Cancel();

                    await _navigationService.Close(this);
                    Closing?.Invoke();
                });
        }

        /// <summary>
        /// Builds an error info dialog hosted by this view model. displayConnection controls
        /// whether the dialog shows its connection button.
        /// </summary>
        private void ShowErrorDialog(string message, bool displayConnection = true)
        {
            InfoDialogViewModel infoDialog = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
            infoDialog.Title = Resource.DeviceState;
            infoDialog.InfoMessage = message;
            infoDialog.IsError = true;
            infoDialog.DisplayConnectionButton = displayConnection;
            infoDialog.HostingModel = this;
            _navigationService.Navigate(infoDialog);
        }

        private void OnEventReceived(MonitorEventBase monitorEvent)
        {
            _messenger.Publish(new ReceivedMonitorEventMessage(this, monitorEvent));
            // Once any event has been decoded, the encryption check never prompts again until the
            // next StartConnectionCommand.
            _receivedAnyEvent = true;
        }

        private void OnLogReceived(LogEvent logEvent)
        {
            _messenger.Publish(new ReceivedSingleEventMessage(this, logEvent));
        }

        private void OnGetData()
        {
            _receivedDataCounter++;
        }

        /// <summary>
        /// On each 5-second tick, it prompts only if more than 3 data callbacks have accumulated,
        /// no event has been decoded, and no prompt is open. For example, a counter of 4 with no
        /// events opens the dialog. The counter is reset after the dialog closes, so the next
        /// prompt waits for fresh data.
        /// </summary>
        private async void CheckIfMonitorIsEncrypted(object source, ElapsedEventArgs e)
        {
            if (_receivedDataCounter > 3 && !_receivedAnyEvent && !_isGettingFirmwareUpdateCode)
            {
                _isGettingFirmwareUpdateCode = true;

                _monitorService.DecryptionCode = await GetFirmwareUpdateCode();

                _receivedDataCounter = 0;
                _isGettingFirmwareUpdateCode = false;
            }
        }

        /// <summary>
        /// Returns the entered MonitorDeviceCode, or null when navigation returns no result; that
        /// null is then assigned as the decryption code.
        /// </summary>
        private async Task<string> GetFirmwareUpdateCode()
        {
            var passwordDialog = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
            passwordDialog.Prepare(new PasswordDialogParams() { DialogType = PasswordDialogType.MonitorDeviceCode });
            passwordDialog.HostingModel = this;
            return (await _navigationService.Navigate(
                    passwordDialog))?.MonitorDeviceCode;
        }
    }
}
