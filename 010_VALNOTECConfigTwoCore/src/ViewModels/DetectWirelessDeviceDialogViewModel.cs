/*
 * Runs a dialog that listens for one wireless device at a time and collects each accepted device's
 * Keeloq frame into the list returned as the dialog result. Initialize subscribes to saved
 * connection settings, resets state and starts detection on a thread-pool task.
 * TryDetectWirelessDevice turns each failure into an error message and a failed step, and a
 * cancellation into closing the dialog. DetectWirelessDevice reads a frame, maps it to a device,
 * checks its type through the caller's delegate, refuses known serials and assigns a slot number.
 * Retry and saved settings restart listening and keep devices already accepted.
 */
#region

using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp;
using BrabeTia.MvvmApp.Enums;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Factories.DependencyInjection;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models.ZonesAndDevices;
using SelriRix.Core.Models;
using SelriRix.Core.ObservableDevice;
using JetBrains.Annotations;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

#endregion

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class DetectWirelessDeviceDialogViewModel : BaseDialogViewModel<int, List<KeeloqFrameSBase>>
    {
        #region Fields

        private uint _serialNumber;
        private string _deviceInfo;
        private UniversalValue _currentStep;
        private IList<ProgressStep> _steps;
        private bool _isDetected;
        private bool _isDetecting;
        private bool _isCorrectDeviceType;
        private string _errorText;
        private bool _displayConnectionButton;
        private bool _isAwaitingCancel;
        private bool _showRetry;
        /// <summary>
        /// Frame from the latest read; cleared by Reset and replaced by each detection attempt.
        /// </summary>
        private KeeloqFrameSBase _keelogFrameS;

        /// <summary>
        /// Frames accepted during this dialog, in order. Created once in Initialize and left alone
        /// by Reset, so they survive retries, feed the duplicate check and form the result.
        /// </summary>
        private List<KeeloqFrameSBase> _detectedDevices;

        private readonly IConnectionService _connectionService;
        private readonly IInputService _inputService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IRemoteControllerService _remoteControllerService;
        private readonly ISmartTagService _smartTagService;
        private readonly IDataContext _context;
        private readonly ISerialPortChecker _serialPortChecker;

        /// <summary>
        /// Token for the saved-settings subscription, released in the parameterless CloseCommand
        /// override.
        /// </summary>
        private MvxSubscriptionToken _connectionSettingsToken;

        #endregion

        #region Properties

        public uint SerialNumber
        {
            get => _serialNumber;
            set => SetProperty(ref _serialNumber, value);
        }

        public string DeviceInfo
        {
            get => _deviceInfo;
            set => SetProperty(ref _deviceInfo, value);
        }

        /// <summary>
        /// Set from the connection service's step callback; it marks the step inside the Steps list
        /// and raises a change for Steps rather than CurrentStep, so bindings redraw the list.
        /// </summary>
        public UniversalValue CurrentStep
        {
            get => _currentStep;
            set
            {
                _currentStep = value;
                _steps.SetCurrentStep(value);
                RaisePropertyChanged(() => Steps);
            }
        }

        public IList<ProgressStep> Steps
        {
            get => _steps;
            set => SetProperty(ref _steps, value);
        }

        public bool IsDetected
        {
            get => _isDetected;
            set => SetProperty(ref _isDetected, value);
        }

        public bool IsDetecting
        {
            get => _isDetecting;
            set => SetProperty(ref _isDetecting, value);
        }

        public bool IsCorrectDeviceType
        {
            get => _isCorrectDeviceType;
            set => SetProperty(ref _isCorrectDeviceType, value);
        }

        public string ErrorText
        {
            get => _errorText;
            set => SetProperty(ref _errorText, value);
        }

        public bool DisplayConnectionButton
        {
            get => _displayConnectionButton;
            set => SetProperty(ref _displayConnectionButton, value);
        }

        public bool IsAwaitingCancel
        {
            get => _isAwaitingCancel;
            set => SetProperty(ref _isAwaitingCancel, value);
        }

        /// <summary>
        /// RetryText depends on IsDetected, so it is refreshed whenever the retry button's
        /// visibility changes.
        /// </summary>
        public bool ShowRetry
        {
            get => _showRetry;
            set
            {
                SetProperty(ref _showRetry, value);
                RaisePropertyChanged(() => RetryText);
            }
        }

        /// <summary>
        /// After a successful read the button offers to detect the next device; after a failure it
        /// offers a plain retry.
        /// </summary>
        public string RetryText => IsDetected ? Resource.DetectNextDevice : Resource.Retry;

        private DateTime LastDataTime { get; set; }

        /// <summary>
        /// Set by the opener before detection; DetectWirelessDevice passes the found device and
        /// true and reads DeviceIsSupported and ErrorMessage from the result. Left null, the call
        /// throws and the catch-all reports a connection failure.
        /// </summary>
        public Func<WirelessDevice, bool, ValidateDeviceTypeResult> IsCorrectWirelessDeviceType { get; set; }

        #endregion

        #region Ctors

        public DetectWirelessDeviceDialogViewModel(IConnectionService connectionService, IInputService inputService, IWirelessDeviceService wirelessDeviceService,
            IDataContext context, ISerialPortChecker serialPortChecker,
            IRemoteControllerService remoteControllerService, ISmartTagService smartTagService)
        {
            _connectionService = connectionService;
            _inputService = inputService;
            _wirelessDeviceService = wirelessDeviceService;
            _context = context;
            _serialPortChecker = serialPortChecker;
            _remoteControllerService = remoteControllerService;
            _smartTagService = smartTagService;
            Title = Resource.DetectDevice;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Saving new connection settings restarts detection, but only once Reset has built the
        /// step list.
        /// </summary>
        private void ConnectionSettingsSaved(ConnectionSettingsSavedMessage obj)
        {
            if (Steps != null)
                RetryCommand();
        }

        public override Task CloseCommand()
        {
            _messenger.Unsubscribe<ConnectionSettingsSavedMessage>(_connectionSettingsToken);
            return base.CloseCommand();
        }

        #endregion

        #region Methods

        /// <summary>
        /// The result list must exist before StartListening, because detection adds to it and
        /// checks it for duplicates. The returned task ends when the first attempt ends or the
        /// port-busy notice is closed.
        /// </summary>
        public override Task Initialize()
        {
            base.Initialize();
            _connectionSettingsToken = _messenger.SubscribeOnMainThread<ConnectionSettingsSavedMessage>(ConnectionSettingsSaved);
            _detectedDevices = new List<KeeloqFrameSBase>();
            Reset();
            return StartListening();
        }

        /// <summary>
        /// Returns the dialog to the listening state: the step list is rebuilt from the connection
        /// service for a detect-device task, every step's flags are cleared and the first step is
        /// marked current.
        /// </summary>
        private void Reset()
        {
            _keelogFrameS = null;
            IsDetected = false;
            IsCorrectDeviceType = false;
            IsAwaitingCancel = false;
            Steps = _connectionService.GetConnectionSteps(ConnectionTaskType.DetectDevice, null).ToProgressSteps();
            foreach (var step in Steps)
            {
                step.IsCurrent = false;
                step.IsDone = false;
                step.IsFailed = false;
            }
            Steps.First().IsCurrent = true;
            LastDataTime = DateTime.Now;
            // Cancelling the old source before replacing it stops a detection still running from
            // an earlier attempt; the new token is the one StartListening passes on.
            TokenSource?.Cancel();
            TokenSource = new CancellationTokenSource();
            ErrorText = string.Empty;
            DisplayConnectionButton = false;
            IsDetecting = true;
            ShowRetry = false;
        }

        private async Task StartListening()
        {
            // When the configuration port is busy, a notice is shown and nothing listens, while
            // IsDetecting stays true from Reset.
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, Resource.DetectionOfDevice, false);
                return;
            }
            // Detection blocks, so it runs on the thread pool. If the token is already cancelled,
            // Task.Run never starts it and the await throws TaskCanceledException to the caller.
            await Task.Run(async () => { await TryDetectWirelessDevice(TokenSource.Token); }, TokenSource.Token);
        }

        /// <summary>
        /// Shared by the error handlers: shows the message and the retry button, optionally the
        /// connection settings button, and marks the current step as failed.
        /// </summary>
        private void DisplayErrorInfo(string message, bool displayConnection = true)
        {
            ErrorText = message;
            DisplayConnectionButton = displayConnection;
            IsDetecting = false;
            ShowRetry = true;
            IsDetected = false;
            Steps.First(s => s.IsCurrent).IsFailed = true;
        }

        /// <summary>
        /// Resolves the connection settings dialog from the IoC container through its interface and
        /// navigates to it.
        /// </summary>
        [UsedImplicitly]
        public async void ShowConnectionSettingsCommand()
        {
            _messenger.Publish(new DoEventsMessage(this));
            var dialog = (BaseDialogViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            await _navigationService.Navigate(dialog);
        }

        /// <summary>
        /// Returns true whenever DetectWirelessDevice ends without throwing, including a null frame
        /// or a rejected device, because those only set ErrorText. Errors after the token is
        /// cancelled are not shown.
        /// </summary>
        public async Task<bool> TryDetectWirelessDevice(CancellationToken token)
        {
            var close = 0;
            try
            {
                DetectWirelessDevice(token);
                return true;
            }
            catch (OperationCanceledException)
            {
                // TaskCanceledException lands here too; the dialog is closed after the handlers,
                // below.
                close = 1;
            }
            catch (TimeoutException ex)
            {
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"Connection lost {ex}");
                    DisplayErrorInfo(Resource.ConnectionLost);
                }
            }
            catch (Exception ex) when(ex is ConnectionException || ex.InnerException is ConnectionException)
            {
                // Reached for a ConnectionException thrown directly or wrapped one level down as
                // the InnerException.
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"Connection failed {ex}");
                    DisplayErrorInfo(Resource.ConnectionFailed);
                }
            }
            catch (WirelessDeviceException ex)
            {
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"Error detecting wireless device {ex}");
                    DisplayErrorInfo(ex.Message);
                }
            }
            catch (MissingFieldException ex)
            {
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"No more place for device of that type {ex}");
                    DisplayErrorInfo(ex.Message);
                }
            }
            catch(UnauthorizedAccessException ex)
            {
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"Unauthorized access {ex}");
                    DisplayErrorInfo(Resource.UnauthorizedAccess);
                }
            }
            catch (NotSupportedDeviceException ex)
            {
                if (!token.IsCancellationRequested)
                {
                    _logger.Error($"Device is not supported {ex}");
                    DisplayErrorInfo(Resource.DeviceIsNotSupported);
                }
            }
            catch (Exception ex)
            {
                // The catch-all also stays silent once the user has pressed cancel, so no error
                // appears while the dialog is closing.
                if (!token.IsCancellationRequested && !IsAwaitingCancel)
                {
                    _logger.Error($"Connection failed {ex}");
                    DisplayErrorInfo(Resource.ConnectionFailed);
                }
            }
            // After a cancellation the dialog closes with the devices accepted so far, or null if
            // none, and a cancelled notice is shown.
            if (close == 1)
            {
                await CloseDialog();
                _messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
            }
            return false;
        }

        /// <summary>
        /// The synchronous service call returns a frame or null and reports progress through
        /// UpdateStepNumber, which moves CurrentStep; the received-message callback does nothing.
        /// </summary>
        private void DetectWirelessDevice(CancellationToken token)
        {
            _keelogFrameS = _connectionService.GetWirelessDeviceSerialNumber(new ConnectionInputModel()
            {
                Token = token,
                ConnectionFeedback = new ConnectionFeedbackModel()
                {
                    UpdateStepNumber = e =>
                    {
                        CurrentStep = e;
                    },

                    ReceivedMessageFromDevice = () =>
                    {
                    }
                }
            });
            // A cancel that lands during the read wins over any frame it returned.
            token.ThrowIfCancellationRequested();
            // A null frame returns without changing any flag, so the dialog keeps showing
            // detection in progress.
            if (_keelogFrameS == null)
                return;
            SerialNumber = _keelogFrameS.SerialNumber;
            IsDetected = true;
            IsDetecting = false;
            ShowRetry = true;
            WirelessDevice detectedWirelessDevice = _wirelessDeviceService.GetDeviceInstance(SerialNumber, _keelogFrameS.Sync, _keelogFrameS.ReSync);
            // An unknown serial still counts as detected, so the button reads as detect-next, but
            // nothing is added to the list.
            if (detectedWirelessDevice == null)
            {
                ErrorText = Resource.UnknownDevice;
                return;
            }
            // The text is the Detected label, the serial as formatted by
            // WirelessDeviceSerialNumberToString, a colon, then the short name and full name.
            DeviceInfo = Resource.Detected + " " + Functions.WirelessDeviceSerialNumberToString(SerialNumber, false) + ": " + detectedWirelessDevice.NameShortcut + " " + detectedWirelessDevice.Name;
            var validateResult = IsCorrectWirelessDeviceType(detectedWirelessDevice, true);
            if (validateResult.DeviceIsSupported)
            {
                // A serial already accepted in this dialog or already present on the device is
                // refused and not added again.
                if (_detectedDevices.Any(dd => dd.SerialNumber == _keelogFrameS.SerialNumber)
                    || _context.ObservableDevice.AllWirelessDevices.Any(wd => wd.SerialNumber == _keelogFrameS.SerialNumber))
                {
                    ErrorText = Resource.WirelessDeviceWithThisSerialNumberAlreadyExists;
                    return;
                }

                // Each family takes its number from a different source: free input lines for
                // detectors and contacts, the smart tag or remote controller service for those;
                // other types keep the number GetDeviceInstance gave them.
                switch (detectedWirelessDevice.Type)
                {
                    case WirelessDeviceType.MotionDetector:
                    case WirelessDeviceType.Curtain:
                    case WirelessDeviceType.Passive:
                    case WirelessDeviceType.PassiveCurtain:
                    case WirelessDeviceType.MagneticContact:
                    case WirelessDeviceType.LeakageSensor:
                    {
                        detectedWirelessDevice.Number = _inputService.GetAvailableWirelessLineId();
                    }
                        break;
                    case WirelessDeviceType.SmartTag:
                    {
                        detectedWirelessDevice.Number = _smartTagService.GetFirstIndex();
                    }
                        break;
                    case WirelessDeviceType.RemoteController:
                    {
                        // A 433 radio remote starts with its Keeloq sync counter at zero.
                        if (detectedWirelessDevice.RadioType == RadioType.Radio433)
                            detectedWirelessDevice.KeeloqCounter.Sync = 0;
                        detectedWirelessDevice.Number = _remoteControllerService.GetFirstIndex();
                    }
                        break;
                }
                // Only a supported device with a new serial reaches this point, so this is the one
                // place a frame joins the result list.
                IsCorrectDeviceType = true;
                _detectedDevices.Add(_keelogFrameS);
                return;
            }
            // An unsupported type shows the validator's message, and IsCorrectDeviceType stays
            // false.
            ErrorText = validateResult.ErrorMessage;
        }

        /// <summary>
        /// Resets state so a step list exists before Initialize runs, which resets again.
        /// </summary>
        public override void Prepare(int parameter)
        {
            Reset();
        }

        /// <summary>
        /// Closes with null when nothing was accepted, otherwise with the accepted frames.
        /// </summary>
        private async Task CloseDialog()
        {
            if (_detectedDevices.Count == 0)
                await CloseCommand(null);
            else
                await CloseCommand(_detectedDevices);
        }

        /// <summary>
        /// Flags the pending cancel first so the catch-all shows no error. While detecting, it
        /// waits one second, cancels the token even if the wait was itself cancelled, then blocks a
        /// pool thread two more seconds before closing, about three seconds in all; when idle it
        /// closes at once.
        /// </summary>
        [UsedImplicitly]
        public async void CancelCommand()
        {
            IsAwaitingCancel = true;
            if (IsDetecting)
                await Task.Delay(1000, TokenSource.Token)
                    .ContinueWith(t =>
                    {
                        TokenSource?.Cancel();
                    })
                    .ContinueWith(t => Thread.Sleep(2000));
            await CloseDialog();
        }

        /// <summary>
        /// Starts a fresh attempt; after a success this is the detect-next action, and devices
        /// already accepted are kept.
        /// </summary>
        [UsedImplicitly]
        public async void RetryCommand()
        {
            Reset();
            await StartListening();
        }

        /// <summary>
        /// Closes with the accepted list, which may be empty rather than null, unlike CloseDialog.
        /// </summary>
        [UsedImplicitly]
        public async void AddCommand()
        {
            await CloseCommand(_detectedDevices);
        }

        #endregion
    }
}
