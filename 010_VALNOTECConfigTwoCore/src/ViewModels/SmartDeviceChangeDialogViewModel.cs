/*
 * Runs a smart-device operation (pair, unpair, remove or refresh) against the current device in a
 * dialog, showing step progress and asking the user for codes and passwords when needed. Prepare
 * stores the connection mode and resets state. Initialize subscribes to connection-settings-saved
 * messages and starts ChangeSmartDevicesCommand. That command builds the step list, creates a
 * fresh TokenSource and runs TryWriteCommand on a background task. Back on the main thread it
 * either closes with NewSmartDevices or marks the current step failed and arms RetryAction. The
 * Write* methods pass callbacks that update CurrentStep and Progress and open password dialogs;
 * cancelling any of those dialogs cancels the shared TokenSource.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public partial class SmartDeviceChangeDialogViewModel : BaseCloseConnectionDialogViewModel<ConnectionTaskType, ICollection<SmartDevice>>
    {
        /// <summary>
        /// Backing value for CurrentStep; its setter keeps Steps, IsDetecting and IsIndeterminate
        /// in step with it.
        /// </summary>
        private UniversalValue _currentStep;
        private IList<ProgressStep> _steps;
        private bool _isDetecting;
        private string _cancelText;
        private bool _showRetry;
        private int _progress;
        private string _errorText;
        private bool _displayConnectionButton;
        private bool _isWorking;

        public UniversalValue CurrentStep
        {
            get { return _currentStep; }
            set
            {
                _currentStep = value;

                // The step list is changed in place, so its instance stays the same and bindings
                // are told about Steps explicitly below; IsIndeterminate is derived from
                // CurrentStep, so it is raised too.
                Steps.SetCurrentStep(value);
                IsDetecting = value == ConnectionStep.DetectingDevice;

                RaisePropertyChanged(() => Steps);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public IList<ProgressStep> Steps {
            get { return _steps; }
            set => SetProperty(ref _steps, value);
        }

        public bool IsDetecting {
            get { return _isDetecting; }
            set => SetProperty(ref _isDetecting, value);
        }

        public string CancelText {
            get { return _cancelText; }
            set => SetProperty(ref _cancelText, value);
        }

        public bool ShowRetry {
            get { return _showRetry; }
            set => SetProperty(ref _showRetry, value);
        }

        public int Progress {
            get { return _progress; }
            set => SetProperty(ref _progress, value);
        }

        public string ErrorText {
            get { return _errorText; }
            set {
                SetProperty(ref _errorText, value);
                // IsIndeterminate depends on ErrorText, so any non-empty error turns an
                // indeterminate progress display off.
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public bool DisplayConnectionButton {
            get { return _displayConnectionButton; }
            set => SetProperty(ref _displayConnectionButton, value);
        }

        public bool IsWorking {
            get { return _isWorking; }
            set => SetProperty(ref _isWorking, value);
        }

        private readonly IDataContext _context;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly ISmartDeviceService _smartDeviceService;

        /// <summary>
        /// Serial list consumed by WriteRemoveDevices; Reset sets it to null, which is why
        /// RetryCommand carries it across.
        /// </summary>
        public List<int> DevicesToRemove { get; set; }
        public SnapL_ControlPanelMode ControlMode { get; set; }

        private IConnectionService _connectionService;
        private ConnectionTaskType _connectionMode;
        /// <summary>
        /// Serial number of the device affected by a pair or unpair; 0 after Reset when nothing was
        /// found.
        /// </summary>
        public int ChangedDeviceId { get; private set; }
        public ICollection<SmartDevice> NewSmartDevices { get; private set; }
        /// <summary>
        /// When true, GetSnapCode skips the stored code and asks the user; every code request and
        /// every Reset clear it again.
        /// </summary>
        private bool _codeError;
        /// <summary>
        /// Switches the code dialog to its temporarily-blocked variant; cleared after each code
        /// request.
        /// </summary>
        private bool _deviceTemporarilyBlocked;
        /// <summary>
        /// Set to ChangeSmartRetryCommand only after a run ends without success and without
        /// cancellation; RetryCommand and ConnectionSettingsSaved invoke it.
        /// </summary>
        private Action RetryAction;
        private bool _caughtCancellation;

        /// <summary>
        /// Passed to the password dialogs as IsFirstTry and set to false after the first prompt, so
        /// later prompts appear as repeated attempts until Reset.
        /// </summary>
        private bool _isFirstTryOsmPassword = true;
        private bool _isFirstTry = true;

        /// <summary>
        /// True only while a step exists, its ParamAsBool flag is set and no error text is shown.
        /// </summary>
        public bool IsIndeterminate {
            get { return CurrentStep != null && CurrentStep.ParamAsBool && string.IsNullOrEmpty(ErrorText); }
        }

        public SmartDeviceChangeDialogViewModel(IAppConfigurationService appConfigurationService,
            IDataContext context,
            ISmartDeviceService smartDeviceService)
        {
            _appConfigurationService = appConfigurationService;
            _context = context;
            _smartDeviceService = smartDeviceService;
        }

        /// <summary>
        /// Reruns the operation after connection settings are saved, but only once a run has built
        /// Steps and a failed run has set RetryAction; before that the message is ignored here.
        /// </summary>
        private void ConnectionSettingsSaved(ConnectionSettingsSavedMessage obj)
        {
            if (Steps != null && RetryAction != null)
            {
                RetryCommand();
            }
        }
        
        private MvxSubscriptionToken _connectionSettingsToken;

        /// <summary>
        /// The strong subscription keeps the handler alive until CloseCommand unsubscribes with the
        /// stored token; the returned task is the first run of the operation.
        /// </summary>
        public override Task Initialize()
        {
            base.Initialize();
            _connectionSettingsToken = _messenger.SubscribeOnMainThread<ConnectionSettingsSavedMessage>(ConnectionSettingsSaved, MvxReference.Strong);
            return ChangeSmartDevicesCommand();
        }
        
        /// <summary>
        /// ControlMode starts as Normal, so the title falls back to the connection mode unless a
        /// caller sets ControlMode before the run. Reset runs before any Steps exist, so its step
        /// loop is skipped here.
        /// </summary>
        public override void Prepare(ConnectionTaskType connMode)
        {
            _connectionMode = connMode;
            ControlMode = SnapL_ControlPanelMode.Normal;
            CancelText = Resource.Cancel1;
            Reset();
        }

        public override Task CloseCommand()
        {
            // Removes the settings subscription made in Initialize so saved settings no longer
            // trigger retries after the dialog closes.
            _messenger.Unsubscribe<ConnectionSettingsSavedMessage>(_connectionSettingsToken);
            return base.CloseCommand();
        }

        /// <summary>
        /// Cancels the token first so the background work and any open password dialog stop, then
        /// closes the dialog with a null result and closes the connection.
        /// </summary>
        public async void CancelCommand()
        {
            ShowRetry = false;
            TokenSource?.Cancel();
            await CloseCommand(null);
            base.CloseConnection();
        }

        public void RetryCommand()
        {
            // Reset clears NewSmartDevices and DevicesToRemove as well, so the device list to
            // remove is kept across it for the retried run.
            var devicesToRemove = DevicesToRemove;
            Reset();
            DevicesToRemove = devicesToRemove;
            RetryAction?.Invoke();
        }

        /// <summary>
        /// Restores all per-run flags and indicators to their starting values. If steps exist,
        /// every step is cleared and the first one becomes current, so Steps must hold at least one
        /// item.
        /// </summary>
        private void Reset()
        {
            _isFirstTryOsmPassword = true;
            _isFirstTry = true;
            _caughtCancellation = false;
            _codeError = false;
            _deviceTemporarilyBlocked = false;
            ChangedDeviceId = 0;
            IsDetecting = false;
            IsWorking = true;
            ErrorText = string.Empty;
            DisplayConnectionButton = false;
            NewSmartDevices = null;
            DevicesToRemove = null;

            if (Steps != null) {
                foreach (ProgressStep step in Steps)
                {
                    step.IsCurrent = false;
                    step.IsDone = false;
                    step.IsFailed = false;
                }

                Steps.First().IsCurrent = true;
            }

            Progress = 0;
        }

        /// <summary>
        /// Shows an error, stops the working indicator and by default offers the
        /// connection-settings button.
        /// </summary>
        private void DisplayErrorInfo(string message, bool displayConnection = true)
        {
            ErrorText = message;
            DisplayConnectionButton = displayConnection;
            IsWorking = false;
        }

        /// <summary>
        /// Saving in the settings dialog raises ConnectionSettingsSavedMessage, which reaches
        /// ConnectionSettingsSaved and retries a failed run.
        /// </summary>
        public async void ShowConnectionSettingsCommand()
        {
            _messenger.Publish(new DoEventsMessage(this));
            
            var dialog = (BaseDialogViewModel) Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            await _navigationService.Navigate(dialog);
        }

        /// <summary>
        /// Wraps the async command in a void method so it fits the Action type of RetryAction.
        /// </summary>
        private async void ChangeSmartRetryCommand()
        {
            await ChangeSmartDevicesCommand();
        }

        public async Task<bool> ChangeSmartDevicesCommand()
        {
            _connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            // Pair and unpair titles take precedence; otherwise the title follows the connection
            // mode, and modes other than RemoveDevices and RefreshSmart leave Title unchanged.
            switch (ControlMode)
            {
                case SnapL_ControlPanelMode.PairSmart:
                    Title = Resource.PairingDevices;
                    break;
                case SnapL_ControlPanelMode.UnpairSmart:
                    Title = Resource.UnpairingDevices;
                    break;
                default:
                    switch (_connectionMode)
                    {
                        case ConnectionTaskType.RemoveDevices:
                            Title = Resource.RemoveDevices;
                            break;
                        case ConnectionTaskType.RefreshSmart:
                            Title = Resource.ConnectionStepReadingDevices;
                            break;
                    }
                    break;
            }
           
            _caughtCancellation = false;
            ConnectionSteps steps = _connectionService.GetConnectionSteps(_connectionMode, null);
            Steps = steps.ToProgressSteps();
            Steps.First().IsCurrent = true;
            ChangedDeviceId = 0;
            ShowRetry = false;
            // Each run gets a new token source, so a cancellation from an earlier run does not
            // affect a retry.
            TokenSource = new CancellationTokenSource();
            CancellationToken token = TokenSource.Token;
            var result = false;
            
            try
            {
                // The continuation runs whether TryWriteCommand succeeds or throws; a throw leaves
                // result false and leads to the failed-step branch. Both Task.Run and ContinueWith
                // take the token, so once cancellation is requested the awaited task is cancelled
                // and the catch block below handles it. Unwrap makes the await also wait for the
                // main-thread work.
                await Task.Run(async () =>
                              {
                                  result = await TryWriteCommand();
                              }, token)
                          .ContinueWith(t => AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                              {
                                  // Success and cancellation both close the dialog and hand
                                  // NewSmartDevices back to the caller, which may be null.
                                  if (token.IsCancellationRequested || result) {
                                      ShowRetry = false;
                                      await CloseCommand(NewSmartDevices);
                                  }
                                  else {
                                      // Marks the step that was running when the operation
                                      // stopped, so the user sees where it failed before retrying.
                                      Steps.First(s => s.IsCurrent).IsFailed = true;
                                      ShowRetry = true;
                                      RetryAction = ChangeSmartRetryCommand;
                                  }
                              }, false),
                              token).Unwrap();
            }
            catch (TaskCanceledException)
            {
                // Reached when cancellation wins the race with the continuation; the dialog still
                // closes, and the method reports false.
                _caughtCancellation = true;
                ShowRetry = false;
                result = false;
                await CloseCommand(NewSmartDevices);
            }
            return result;
        }

        /// <summary>
        /// Builds the input shared by all write operations. Its feedback callbacks run on the
        /// background task but marshal every dialog to the main thread, and any dialog dismissed
        /// without an answer cancels TokenSource.
        /// </summary>
        private WriteMemoryInputModel GetBasicWriteMemoryInputModel()
        {
            return new WriteMemoryInputModel
            {
                Token = TokenSource.Token,
                Device = _context.CurrentContext,
                ConnectionFeedback = new ConnectionFeedbackModel
                {
                    UpdateStepNumber = e => { CurrentStep = e; },
                    ChangeProgressValue = e => { Progress = e; },
                    ReceivedMessageFromDevice = () => { },
                    GetSnapCode = async (serialNumber, deviceType) =>
                    {
                        // A stored code is used unless the previous code was rejected; with no
                        // usable code the user is asked for one.
                        var code = _codeError ? null : _appConfigurationService.GetServiceOrInstallerCode(serialNumber, deviceType);
                        if (code == null)
                        {
                            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                            {
                                var passwordDialogParams = new PasswordDialogParams
                                {
                                    SerialNumber = serialNumber.ToString(),
                                    IsFirstTry = _isFirstTry,
                                    DialogType = _deviceTemporarilyBlocked ? PasswordDialogType.DeviceTemporarilyBlocked : PasswordDialogType.ServiceOrInstallerCode,
                                    DeviceType = deviceType
                                };
                                var viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                                PasswordDialogParams result = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, passwordDialogParams, token: TokenSource.Token);

                                // A dismissed dialog or an empty answer cancels the whole
                                // operation, and null is returned as the code.
                                if (result == null || result.DeviceCode == null)
                                {
                                    TokenSource.Cancel();
                                }
                                else
                                {
                                    code = result.DeviceCode;
                                }

                                _isFirstTry = false;
                            }, true);
                        }
                        else
                        {
                            // A code that came from storage is written back for this serial number
                            // and device type.
                            _appConfigurationService.SetServiceOrInstallerCode(serialNumber, deviceType, code);
                        }

                        _codeError = false;
                        _deviceTemporarilyBlocked = false;
                        return code;
                    },
                    GetOsmData = async ex =>
                    {
                        // Chooses explanatory text from the exception type that caused the
                        // request; any other type leaves it empty.
                        var extraInfo = string.Empty;
                        switch (ex)
                        {
                            case ConnectionException _:
                                extraInfo = GaltaLio.Resources.Resource.ProblemWithSerialNumber;
                                break;
                            case WrongCodeException _:
                                extraInfo = GaltaLio.Resources.Resource.InvalidAccessCode;
                                break;
                            case DeviceTemporarilyBlockedException  _:
                                extraInfo = GaltaLio.Resources.Resource.DeviceIsTemporarilyBlocked;
                                break;
                        }

                        OsmDataModel result = null;

                        // The dialog is pre-filled with the stored OSM serial, code and type; a
                        // dismissed dialog cancels the operation and null is returned.
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            var passwordDialogParams = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmData,
                                IsFirstTry = _isFirstTry,
                                SerialNumber = _appConfigurationService.GetOsmSerial(),
                                DeviceCode = _appConfigurationService.GetOsmDeviceCode(),
                                OsmDeviceType = _appConfigurationService.GetOsmDeviceType()
                            };
                            
                            var viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            viewModel.ExtraInfo = extraInfo;
                            PasswordDialogParams passwordDialogResult = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, passwordDialogParams, token: TokenSource.Token);

                            if (passwordDialogResult == null)
                            {
                                TokenSource.Cancel();
                            }
                            else
                            {
                                result = new OsmDataModel{DeviceCode = passwordDialogResult.DeviceCode, SerialNumber = passwordDialogResult.SerialNumber};
                            }

                            _isFirstTry = false;
                        }, true);

                        return result;

                    },
                    GetOsmPassword = async () =>
                    {
                        // Uses its own first-try flag, separate from the code and OSM data
                        // prompts, and is pre-filled with the stored password.
                        string result = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            var passwordDialogParams = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmPassword,
                                IsFirstTry = _isFirstTryOsmPassword,
                                Password = _appConfigurationService.GetOsmPassword()
                            };

                            var viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            PasswordDialogParams passwordDialogResult = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, passwordDialogParams, token: TokenSource.Token);

                            if (passwordDialogResult == null)
                            {
                                TokenSource.Cancel();
                            }
                            else
                            {
                                result = passwordDialogResult.Password;
                            }

                            _isFirstTryOsmPassword = false;
                        }, true);

                        return result;
                    }
                }
            };
        }

        /// <summary>
        /// For PairSmart, the new device is built from the returned packet data and its serial
        /// becomes ChangedDeviceId. Otherwise the first returned device's serial is used; when none
        /// is returned, ChangedDeviceId keeps its previous value (0 after Reset).
        /// </summary>
        private void WritePairUnpair() {
            IConnectionService connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            WriteMemoryInputModel model = GetBasicWriteMemoryInputModel();
            SmartDevicesDetectModel result = connectionService.WritePairUnpairSmart(model, ControlMode);

            if (ControlMode == SnapL_ControlPanelMode.PairSmart) {
                SmartDevice newSmartDevice = _smartDeviceService.CreateSmartDeviceFromSections(result.PacketData);
                ChangedDeviceId = newSmartDevice.SerialNumber;
            }
            else {
                ChangedDeviceId = result.ReturnedDevices?.FirstOrDefault()?.SerialNumber ?? ChangedDeviceId;
            }

            NewSmartDevices = result.ReturnedDevices;

            // Runs after the results are stored, so a cancellation requested from a dialog during
            // the write ends the task as cancelled instead of successful.
            TokenSource.Token.ThrowIfCancellationRequested();
        }

        private void WriteRemoveDevices() {
            IConnectionService connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            WriteMemoryInputModel model = GetBasicWriteMemoryInputModel();
            var data = connectionService.RemoveDevices(model, DevicesToRemove, SnapL_DeviceType.DEVICE_Z);
            // The cast yields null when the returned data is not an ICollection<SmartDevice>, so
            // the dialog then closes with no device list.
            NewSmartDevices = data as ICollection<SmartDevice>;
            TokenSource.Token.ThrowIfCancellationRequested();
        }

        /// <summary>
        /// Refreshes the device list through the connection service and stores it as the dialog
        /// result; cancellation is checked only after the call returns.
        /// </summary>
        private void WriteRefreshDevices() {
            IConnectionService connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            WriteMemoryInputModel model = GetBasicWriteMemoryInputModel();
            ICollection<SmartDevice> devices = connectionService.RefreshSmartDevices(model);
            NewSmartDevices = devices;
            TokenSource.Token.ThrowIfCancellationRequested();
        }
    }
}
