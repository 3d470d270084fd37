/*
 * Drives a dialog that writes edited settings to a connected device, plus two variants that write
 * one smart device or run one smart home scene. ViewAppearing preselects the check boxes from what
 * changed between the device copy and the edited copy, and the change handlers from AddActions
 * keep CanWrite in step. Each Start method resets the retry flags, shows a progress dialog with
 * its step list, and runs TryWriteCommand on a worker thread. A continuation then either closes
 * the dialogs or marks the current step failed and offers retry. The callbacks built in
 * GetBasicWriteMemoryInputModel open password, firmware and SIM dialogs on the main thread, and
 * collect warnings that ShowWarningDialog shows later.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public partial class WriteConfigurationDialogViewModel : BaseDialogViewModel, IContextChecker
    {
        /// <summary>
        /// Bound list for the view: the code field followed by the header group that holds the
        /// write check boxes, built in InitializeGroups.
        /// </summary>
        private IList<ListItemModel> _generalOptionsGroup;

        /// <summary>
        /// Code typed by the user; its label switches between device access code and service or
        /// installer code depending on the connection type.
        /// </summary>
        private readonly PasswordTextListItemModel _serviceOrInstallerCode;
        private readonly HeaderListItemModel _writeSettingsGroup;
        /// <summary>
        /// The check boxes below choose which parts get written; they feed the step list, the write
        /// input model and the config merge in WriteConfiguration.
        /// </summary>
        private readonly CheckableListItemModel _isTimeWritten;
        private readonly CheckableListItemModel _isUsersWritten;
        private readonly CheckableListItemModel _isDevicesWritten;
        private readonly CheckableListItemModel _isConfigWritten;
        private readonly CheckableListItemModel _isSmartHomeWritten;
        /// <summary>
        /// True when at least one check box is ticked; recomputed by UpdateCanWrite.
        /// </summary>
        private bool _canWrite;

        #region Time groups templates

        /// <summary>
        /// Only the clock part of Time is used; WriteConfiguration joins it with the calendar part
        /// of Date.
        /// </summary>
        private DateTime? _time;

        public DateTime? Time
        {
            get => _time;
            set => SetProperty(ref _time, value);
        }

        private DateTime _date;

        public DateTime Date
        {
            get => _date;
            set => SetProperty(ref _date, value);
        }

        /// <summary>
        /// Mirrors the time check box, so the date and time pickers appear only when time is being
        /// written.
        /// </summary>
        private bool _dateTimeShown;

        public bool DateTimeShown
        {
            get => _dateTimeShown;
            set => SetProperty(ref _dateTimeShown, value);
        }

        #endregion

        private readonly IDataContext _context;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly IConfigurationService _configurationService;
        private readonly ISerialPortChecker _serialPortChecker;
        private readonly IDeviceService _deviceService;
        private readonly IAppConfigurationService _appConfiguration;
        private readonly IFirmwareService _firmwareService;
        private readonly ISnapService _snapService;

        /// <summary>
        /// Resolved again at the start of every write, so each attempt uses a fresh connection
        /// service instance.
        /// </summary>
        private IConnectionService _connectionService;

        private readonly ProgressDialogViewModel _progressDialog;

        /// <summary>
        /// Device serial kept between writes; GetSnapCode updates it from the serial the device
        /// reports.
        /// </summary>
        private uint _serialNumber;

        /// <summary>
        /// Set after the first code request, so the code typed in the field is stored against the
        /// serial only once.
        /// </summary>
        private bool _codeGotFromControl;
        /// <summary>
        /// When set, GetSnapCode skips the stored code and prompts the user; it and the blocked
        /// flag are cleared after every code request.
        /// </summary>
        private bool _codeError;
        private bool _deviceTemporarilyBlocked;
        /// <summary>
        /// First-try flags, reset by each Start method, are passed to the password dialogs so they
        /// can tell a first prompt from a repeat after a failure.
        /// </summary>
        private bool _isFirstTryOsmPassword;
        private bool _isFirstTry;
        private bool _isFirstServiceCodeTry;
        /// <summary>
        /// Set when the cancellation path in a Start method runs.
        /// </summary>
        private bool _caughtCancellation;
        /// <summary>
        /// Input model of the last write; the success path reads its Device to check extension
        /// modules.
        /// </summary>
        private WriteMemoryInputModel _currentWriteModel;
        /// <summary>
        /// Set through the IsWritingConfiguration callback; while true, error texts get an added
        /// notice that the device may work incorrectly.
        /// </summary>
        private bool _isWritingConfiguration;
        /// <summary>
        /// Taken from the change set in ViewAppearing; together with a wired-only device and an OSM
        /// server connection it triggers the wireless-saving question before writing.
        /// </summary>
        private bool _settingsNotChangedByWirelessDifferent;

        /// <summary>
        /// Warnings appended by the AddWarnings callback and shown as one bulleted dialog by
        /// ShowWarningDialog.
        /// </summary>
        private ICollection<string> _warnings;

        public IList<ListItemModel> GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public bool CanWrite
        {
            get => _canWrite;
            set => SetProperty(ref _canWrite, value);
        }

        public override string Title => Resource.WriteConfiguration;

        /// <summary>
        /// True when time is written and none of config, users or devices is; then the config write
        /// and read steps are dropped. Unlike IsOnlyTimeUpdate it ignores smart home, so time plus
        /// smart home still counts here.
        /// </summary>
        private bool ShouldReadConfiguration
            => _isTimeWritten.Checked && !_isConfigWritten.Checked && !_isUsersWritten.Checked && !_isDevicesWritten.Checked;

        /// <summary>
        /// Time alone: WriteConfiguration then leaves the device context untouched and builds no
        /// merged config.
        /// </summary>
        private bool IsOnlyTimeUpdate
            => _isTimeWritten.Checked && !_isConfigWritten.Checked && !_isUsersWritten.Checked && !_isDevicesWritten.Checked && !_isSmartHomeWritten.Checked;

        /// <summary>
        /// Smart home alone: StartWriteConfigurationCommand drops the config write and read steps.
        /// </summary>
        private bool IsOnlySmartHomeUpdate 
            => _isSmartHomeWritten.Checked && !_isConfigWritten.Checked && !_isUsersWritten.Checked && !_isDevicesWritten.Checked && !_isTimeWritten.Checked;

        /// <summary>
        /// Sections sent by WriteSmartDevice; they must be set before that write runs.
        /// </summary>
        public ICollection<SectionValue> SmartDeviceSections { get; set; }

        /// <summary>
        /// Read by position in WriteSmartScene: element 0 as the scene name string, element 1 as
        /// the TCL action list.
        /// </summary>
        public ICollection<object> SmartSceneData { get; set; }

        public override void ViewAppearing()
        {
            // Both pickers start at the current local time each time the view appears.
            Date = DateTime.Now;
            Time = DateTime.Now;

            // A serial captured earlier stays when the current context has none. For example, 1234
            // from a past write and a null context serial keeps 1234; a context serial always
            // wins.
            if (_serialNumber == 0 || _context.CurrentContext.SerialNumber.HasValue)
            {
                _serialNumber = _context.CurrentContext.SerialNumber.GetValueOrDefault();
            }

            bool isOsmServerConnection = _appConfiguration.GetConnectionType() == ConnectionType.OsmServer;

            InitIsUserWrittenListItem(isOsmServerConnection);

            // The stored code for this serial and device type prefills the field; a missing code
            // becomes an empty string.
            string serviceCode = _appConfigurationService.GetServiceOrInstallerCode(_serialNumber, _context.CurrentContext.Type);
            _serviceOrInstallerCode.Value = serviceCode ?? string.Empty;
            _serviceOrInstallerCode.Text = isOsmServerConnection ? Resource.DeviceAccessCode : Resource.ServiceOrInstallerCode;

            bool usersAvailable = _context.CurrentContext.Properties.Support.Users;
            bool devicesAvailable = _context.CurrentContext.Properties.Support.DevicesWithZonesSeparate;
            bool smartHomeAvailable = _context.CurrentContext.Properties.Support.SmartHomeConfiguration;

            // Each check box is ticked only when its part is supported and has changed; time is
            // always ticked. Users and smart home stay hidden on OSM server connections.
            WhatWasChangedModel whatWasChanged = _configurationService.GetWhatWasChanged(_context.DeviceContext, _context.CurrentContext);
            _isUsersWritten.Checked = usersAvailable && whatWasChanged.UsersGroup;
            _isUsersWritten.IsVisible = usersAvailable && !isOsmServerConnection;
            _isSmartHomeWritten.Checked = smartHomeAvailable && whatWasChanged.SmartDevices;
            _isSmartHomeWritten.IsVisible = smartHomeAvailable && !isOsmServerConnection;
            _isDevicesWritten.Checked = devicesAvailable && whatWasChanged.DetectorsGroup;
            _isDevicesWritten.IsVisible = devicesAvailable;
            _isConfigWritten.Checked = whatWasChanged.SystemConfiguration;
            _isTimeWritten.Checked = true;
            _settingsNotChangedByWirelessDifferent = whatWasChanged.SettingNotSavedByWireless;
            // Boxes preselected because their part changed start as not valid; any toggle makes
            // them valid through the handlers in AddActions.
            _isUsersWritten.IsValid = !_isUsersWritten.Checked;
            _isDevicesWritten.IsValid = !_isDevicesWritten.Checked;
            _isConfigWritten.IsValid = !_isConfigWritten.Checked;
            _isSmartHomeWritten.IsValid = !_isSmartHomeWritten.Checked;
        }

        /// <summary>
        /// Builds the users label from the supported user kinds. With users and remote controllers
        /// supported it reads "Users, Remote controllers"; on an OSM server it uses one fixed text
        /// and the item is hidden.
        /// </summary>
        private void InitIsUserWrittenListItem(bool isOsmServerConnection)
        {
            DeviceSupportedProperties supportedProperties = _context.CurrentContext.Properties.Support;
            var users = new List<string>();

            if (supportedProperties.Users)
            {
                users.Add(Resource.Users);
            }

            if (supportedProperties.RemoteController)
            {
                users.Add(Resource.RemoteControllers2);
            }

            if (supportedProperties.AvaKey)
            {
                users.Add(Resource.SmartTagMarkers);
            }

            _isUsersWritten.Text = isOsmServerConnection ? Resource.RemotesSmarts : string.Join(", ", users);
            _isUsersWritten.IsVisible = !isOsmServerConnection;
        }

        /// <summary>
        /// Order here is the order the check boxes appear under the write settings header.
        /// </summary>
        private void InitializeGroups()
        {
            _writeSettingsGroup.Items = new List<ListItemModel>
            {
                _isUsersWritten,
                _isDevicesWritten,
                _isConfigWritten,
                _isSmartHomeWritten,
                _isTimeWritten
            };

            GeneralOptionsGroup = new List<ListItemModel>
            {
                _serviceOrInstallerCode,
                _writeSettingsGroup
            };
        }

        /// <summary>
        /// Each toggle marks its item valid and recomputes CanWrite. The time toggle also shows or
        /// hides the pickers and resets them to now.
        /// </summary>
        private void AddActions()
        {
            _isUsersWritten.ChangeStateAction += () =>
            {
                _isUsersWritten.IsValid = true;
                UpdateCanWrite();
            };

            _isDevicesWritten.ChangeStateAction += () =>
            {
                _isDevicesWritten.IsValid = true;
                UpdateCanWrite();
            };

            _isConfigWritten.ChangeStateAction += () =>
            {
                _isConfigWritten.IsValid = true;
                UpdateCanWrite();
            };

            _isSmartHomeWritten.ChangeStateAction += () =>
            {
                _isSmartHomeWritten.IsValid = true;
                UpdateCanWrite();
            };

            _isTimeWritten.ChangeStateAction += () =>
            {
                DateTimeShown = _isTimeWritten.Checked;
                Date = DateTime.Now;
                Time = DateTime.Now;
                UpdateCanWrite();
            };
        }

        private void UpdateCanWrite()
        {
            // Non-short-circuit OR gives the same result as ||: CanWrite is false only when every
            // box is unticked.
            CanWrite = _isUsersWritten.Checked| _isDevicesWritten.Checked| _isConfigWritten.Checked| _isTimeWritten.Checked|_isSmartHomeWritten.Checked;
        }

        /// <summary>
        /// On success the users, devices, time and smart home boxes are unticked; the config box
        /// keeps its state.
        /// </summary>
        public async void WriteCommand()
        {
            _caughtCancellation = false;
            var result = await StartWriteConfigurationCommand();
            if (result)
            {
                _isUsersWritten.Checked = false;
                _isDevicesWritten.Checked = false;
                _isTimeWritten.Checked = false;
                _isSmartHomeWritten.Checked = false;
            }
        }

        public async void WriteSmartDeviceCommand()
        {
            await StartWriteSmartDeviceCommand();
        }

        public async void WriteSmartSceneCommand()
        {
            await StartWriteSmartSceneCommand();
        }

        /// <summary>
        /// Runs one smart home scene through the same progress, retry and cancel flow as the
        /// configuration write, with its own step list and title.
        /// </summary>
        public async Task<bool> StartWriteSmartSceneCommand()
        {
            _caughtCancellation = false;
            // A port already used for configuration stops the run with an info dialog before any
            // state is touched.
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, _progressDialog.Title, false, false);
                return false;
            }
            
            _isFirstTry = true;
            _isFirstServiceCodeTry = true;
            _isFirstTryOsmPassword = true;

            _connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            _progressDialog.Title = Resource.RunningSmartHomeScene;

            var steps = _connectionService.GetConnectionSteps(ConnectionTaskType.RunSmartDeviceScene, null);
            _progressDialog.Steps = steps.ToProgressSteps();
            _progressDialog.Steps.First().IsCurrent = true;
            // During a retry the progress dialog is already open, so it is only reset and not
            // opened again.
            if (!_progressDialog.ShowRetry)
            {
                await _navigationService.Navigate(_progressDialog);
            }

            _progressDialog.ShowRetry = false;
            // A new token source per attempt, because a token from a cancelled attempt stays
            // cancelled.
            _progressDialog.TokenSource = new CancellationTokenSource();
            var token = _progressDialog.TokenSource.Token;

            _progressDialog.Reset();

            var result = false;

            try
            {
                await Task.Run(async () =>
                    {
                        result = await TryWriteCommand(_progressDialog, ConnectionTaskType.RunSmartDeviceScene);
                    }, token)
                    .ContinueWith(async t =>
                    {
                        // Cancelling or succeeding closes both dialogs. A failure marks the
                        // current step failed and points the retry button back at this same
                        // command.
                        if (token.IsCancellationRequested || result)
                        {
                            _progressDialog.ShowRetry = false;
                            await _progressDialog.CloseCommand();
                            await CloseCommand();
                        }
                        else
                        {
                            _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                            _progressDialog.ShowRetry = true;
                            _progressDialog.RetryAction = WriteSmartSceneCommand;
                        }
                    }, token);
            }
            catch (TaskCanceledException)
            {
                _caughtCancellation = true;
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
                result = false;
            }
            finally
            {
                // Runs on every path, including cancellation, so a wired coordinator link is ended
                // after each attempt.
                CloseConnection();
            }

            // Shows any warnings the device reported through the AddWarnings callback.
            ShowWarningDialog();

            return result;
        }

        /// <summary>
        /// Writes a single smart device using SmartDeviceSections. The flow matches the scene
        /// command except for the title, step list and retry target.
        /// </summary>
        public async Task<bool> StartWriteSmartDeviceCommand()
        {
            _caughtCancellation = false;
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, _progressDialog.Title, false, false);
                return false;
            }
            _isFirstTry = true;
            _isFirstServiceCodeTry = true;
            _isFirstTryOsmPassword = true;

            _connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            _progressDialog.Title = Resource.WriteDevice;

            var steps = _connectionService.GetConnectionSteps(ConnectionTaskType.WriteSingleSmart, null);
            _progressDialog.Steps = steps.ToProgressSteps();
            _progressDialog.Steps.First().IsCurrent = true;
            if (!_progressDialog.ShowRetry)
            {
                await _navigationService.Navigate(_progressDialog);
            }

            _progressDialog.ShowRetry = false;
            _progressDialog.TokenSource = new CancellationTokenSource();
            var token = _progressDialog.TokenSource.Token;

            _progressDialog.Reset();

            var result = false;

            try
            {
                await Task.Run(async () =>
                    {
                        result = await TryWriteCommand(_progressDialog, ConnectionTaskType.WriteSingleSmart);
                    }, token)
                    .ContinueWith(async t =>
                    {
                        if (token.IsCancellationRequested || result)
                        {
                            _progressDialog.ShowRetry = false;
                            await _progressDialog.CloseCommand();
                            await CloseCommand();
                        }
                        else
                        {
                            _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                            _progressDialog.ShowRetry = true;
                            _progressDialog.RetryAction = WriteSmartDeviceCommand;
                        }
                    }, token);
            }
            catch (TaskCanceledException)
            {
                _caughtCancellation = true;
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
                result = false;
            }
            finally
            {
                CloseConnection();
            }

            ShowWarningDialog();

            return result;
        }

        /// <summary>
        /// Main write path: checks that the port is free, may ask about saving wireless settings,
        /// trims the step list to the chosen parts, runs the write, and restores the device copy if
        /// the write did not succeed.
        /// </summary>
        public async Task<bool> StartWriteConfigurationCommand()
        {
            _caughtCancellation = false;
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, _progressDialog.Title, false, false);
                return false;
            }

            // On wired-only devices reached through the OSM server with settings not savable over
            // wireless, the user must answer No to continue; any other answer aborts with false.
            if (_context.CurrentContext.Properties.Support.SettingsSavedByWiredConnectionOnly &&
                _appConfiguration.GetConnectionType() == ConnectionType.OsmServer &&
                _settingsNotChangedByWirelessDifferent)
            {
                SavingWirelessSettingsDialogViewModel vm = Mvx.IoCProvider.IoCConstruct<SavingWirelessSettingsDialogViewModel>();
                DialogResult dialogResult = await _navigationService.Navigate<DialogResult>(vm, null, new CancellationTokenSource().Token);
                if (dialogResult != DialogResult.No)
                {
                    return false;
                }
            }

            _isFirstTry = true;
            _isFirstServiceCodeTry = true;
            _isFirstTryOsmPassword = true;

            _connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            ConnectionSteps steps = _connectionService.GetConnectionSteps(ConnectionTaskType.WriteConfig, _context.CurrentContext);

            // The read-back step is dropped when re-reading is switched off, or when config, users
            // and devices are all written.
            if (!_configurationService.ConfigurationReRead)
            {
                steps.Remove(ConnectionStep.ReadingConfiguration);
            }

            if (_isConfigWritten.Checked && _isUsersWritten.Checked && _isDevicesWritten.Checked)
            {
                steps.Remove(ConnectionStep.ReadingConfiguration);
            }

            // Each unticked part removes its write step, so the progress list shows only the work
            // that will run.
            if (!_isTimeWritten.Checked)
            {
                steps.Remove(ConnectionStep.WritingDateTime);
            }

            if (!_isUsersWritten.Checked)
            {
                steps.Remove(ConnectionStep.WritingUserRelated);
            }

            if (!_isDevicesWritten.Checked)
            {
                steps.Remove(ConnectionStep.WritingDevices);
            }

            if (!_isSmartHomeWritten.Checked)
            {
                steps.Remove(ConnectionStep.WritingSmartHomeConfiguration);
            }

            // Example: only time ticked makes ShouldReadConfiguration true, which removes both
            // config steps; the unticked checks above already removed the users, devices and smart
            // home steps.
            if (ShouldReadConfiguration)
            {
                steps.Remove(ConnectionStep.WritingConfiguration);
                steps.Remove(ConnectionStep.ReadingConfiguration);
            }

            if (IsOnlySmartHomeUpdate)
            {
                steps.Remove(ConnectionStep.WritingConfiguration);
                steps.Remove(ConnectionStep.ReadingConfiguration);
            }

            _progressDialog.Steps = steps.ToProgressSteps();
            _progressDialog.Steps.First().IsCurrent = true;
            if (!_progressDialog.ShowRetry)
            {
                await _navigationService.Navigate(_progressDialog);
            }

            _progressDialog.ShowRetry = false;
            _progressDialog.TokenSource = new CancellationTokenSource();
            var token = _progressDialog.TokenSource.Token;

            _progressDialog.Reset();

            // A clone of the device copy, or of the edited copy when none exists, taken before
            // WriteConfiguration replaces the device context.
            var backupDeviceContext = _deviceService.GetDeviceClone(_context.DeviceContext ?? _context.CurrentContext);
            bool result = false;

            try
            {
                await Task.Run(async () =>
                {
                    result = await TryWriteCommand(_progressDialog, ConnectionTaskType.WriteConfig);
                }, token)
                    .ContinueWith(async t =>
                    {
                        if (token.IsCancellationRequested || result)
                        {
                            _progressDialog.ShowRetry = false;
                            await _progressDialog.CloseCommand();
                            await CloseCommand();
                        }
                        else
                        {
                            _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                            _progressDialog.ShowRetry = true;
                            _progressDialog.RetryAction = WriteCommand;
                        }
                        
                        // On success the snackbar is a plain success when the written device has
                        // the modules its config needs, otherwise a warning.
                        // ConfigurationWrittenMessage is then published for other listeners.
                        if (result)
                        {
                            bool configRequiredModules = _deviceService.CheckConfigRequiredModules(_context.DeviceContext, _currentWriteModel.Device);
                            _messenger.Publish(new SnackBarMessage(this, configRequiredModules
                                ? SnackBarMessageFactory.CorrectMessage(Resource.ConfigurationWasWriteSuccessfully)
                                : SnackBarMessageFactory.WarringMessage(Resource.ConfigurationUsesExtensionModulesNotPresent)));
                            _messenger.Publish(new ConfigurationWrittenMessage(this));
                            await CloseCommand();
                        }
                    }, token);
            }
            catch (TaskCanceledException)
            {
                _caughtCancellation = true;
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
                result = false;
            }
            finally
            {
                CloseConnection();
            }

            // A failed or cancelled write puts back the device copy saved before the attempt,
            // dropping the merged copy WriteConfiguration put in place.
            if (!result)
            {
                _context.DeviceContext = backupDeviceContext;
            }

            ShowWarningDialog();

            return result;
        }

        /// <summary>
        /// Also shows pending warnings when the dialog goes away.
        /// </summary>
        public override void ViewDisappeared()
        {
            base.ViewDisappeared();
            ShowWarningDialog();
        }

        /// <summary>
        /// On the first try a code in a valid format from the field is used without asking.
        /// Otherwise a service code dialog runs on the main thread, and a dismissed dialog yields
        /// null.
        /// </summary>
        private async Task<string> AskForServiceCode()
        {
            string code = null;

            if (_isFirstServiceCodeTry && Functions.IsCodeText(_serviceOrInstallerCode.Value))
            {
                code = _serviceOrInstallerCode.Value;
                _isFirstServiceCodeTry = false;
            }
            else
            {
                await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                {
                    var input = new PasswordDialogParams
                    {
                        DialogType = PasswordDialogType.ServiceCode,
                        IsFirstTry = _isFirstServiceCodeTry
                    };
                    var vm = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                    vm.HostingModel = HostingModel;

                    PasswordDialogParams output = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(vm, input);
                    code = output?.DeviceCode;
                    _isFirstServiceCodeTry = false;
                }, true);
            }

            return code;
        }

        private void ShowWarningDialog()
        {
            if (_warnings != null && _warnings.Count > 0)
            {
                // Each warning goes on its own line with a bullet, so ["A","B"] becomes "• A\r\n•
                // B".
                string message = string.Join("\r\n", _warnings.Select(w => "• " + w).ToArray());
                _messenger.Publish(new ShowDialogInMainViewMessage(this, Resource.UnsuccessfulAttemptToSaveElements, message, true));
            }
        }

        private void DisplayErrorMessage(string errorMessage)
        {
            // For example "Timeout" becomes "Timeout. " plus the attention notice while a config
            // write is in progress.
            errorMessage = _isWritingConfiguration
                ? errorMessage + ". " + Resource.AttentionTheDeviceMayWorkIncorrectly
                : errorMessage;

            _progressDialog.DisplayErrorInfo(errorMessage, true);
        }

        /// <summary>
        /// Copies the current check box states, first-try flag and device context into a new input
        /// model. The callbacks let the connection layer ask the user for data; answers come back
        /// through the returned tasks, and a dismissed dialog cancels the progress token.
        /// </summary>
        private WriteMemoryInputModel GetBasicWriteMemoryInputModel(ProgressDialogViewModel viewModel, CancellationTokenSource tokenSource, string serviceCode)
        {
            // The write token comes from the progress dialog's token source; the tokenSource
            // argument is used only to cancel the dialogs these callbacks open.
            return new WriteMemoryInputModel
            {
                Token = viewModel.TokenSource.Token,
                IsFirstTryConnection = _isFirstTry,
                Device = _context.DeviceContext,
                WriteDateTime = _isTimeWritten.Checked,
                WriteConfig = _isConfigWritten.Checked,
                WriteDevices = _isDevicesWritten.Checked,
                ServiceCode = serviceCode,
                WriteSmartHomeConfiguration = _isSmartHomeWritten.Checked,
                WriteUserRelated = _isUsersWritten.Checked,
                ConnectionFeedback = new ConnectionFeedbackModel
                {
                    IsWritingConfiguration = e => _isWritingConfiguration = e,
                    UpdateStepNumber = e =>
                    {
                        viewModel.CurrentStep = e;
                    },
                    ChangeProgressValue = e => viewModel.Progress = e,
                    ReceivedMessageFromDevice = () => { },
                    GetSnapCode = async (serialNumber, deviceType) =>
                    {
                        // On the first code request, a valid code typed in the field is stored for
                        // the reported serial and type, so the lookup below finds it.
                        if (!_codeGotFromControl)
                        {
                            if (Functions.IsCodeText(_serviceOrInstallerCode.Value))
                            {
                                _appConfigurationService.SetServiceOrInstallerCode(serialNumber, deviceType, _serviceOrInstallerCode.Value);
                            }

                            _codeGotFromControl = true;
                        }

                        _serialNumber = serialNumber;
                        // A flagged code error skips the stored code and forces a prompt. A found
                        // code is stored again; a prompt shows the blocked-device text when that
                        // flag is set.
                        string code = _codeError ? null : _appConfigurationService.GetServiceOrInstallerCode(serialNumber, deviceType);
                        if (code == null)
                        {
                            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                            {
                                var input = new PasswordDialogParams
                                {
                                    SerialNumber = serialNumber.ToString(),
                                    IsFirstTry = _isFirstTry,
                                    DialogType = _deviceTemporarilyBlocked
                                        ? PasswordDialogType.DeviceTemporarilyBlocked
                                        : PasswordDialogType.ServiceCode,
                                    DeviceType = deviceType
                                };
                                var vm = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                                PasswordDialogParams output =
                                    await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(vm, input, null, tokenSource.Token);
                                // Dismissing the prompt or giving no code cancels the whole write,
                                // and the callback returns null.
                                if (output == null || output.DeviceCode == null)
                                {
                                    viewModel.TokenSource.Cancel();
                                }
                                else
                                {
                                    code = output.DeviceCode;
                                }

                                _isFirstTry = false;
                            }, true);
                        }
                        else
                        {
                            _appConfigurationService.SetServiceOrInstallerCode(serialNumber, deviceType, code);
                        }

                        _codeError = false;
                        _deviceTemporarilyBlocked = false;
                        return code;
                    },
                    GetOsmData = async ex =>
                    {
                        string extraInfo = string.Empty;
                        // The exception that triggered the request picks the hint shown in the OSM
                        // dialog: serial problem, wrong code or temporarily blocked. Any other
                        // exception shows no hint.
                        if (ex is ConnectionException)
                        {
                            extraInfo = Resource.ProblemWithSerialNumber;
                        }
                        else if (ex is WrongCodeException)
                        {
                            extraInfo = Resource.InvalidAccessCode;
                        }
                        else if (ex is DeviceTemporarilyBlockedException)
                        {
                            extraInfo = Resource.DeviceIsTemporarilyBlocked;
                        }
                        OsmDataModel data = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            // The dialog is prefilled with the stored OSM serial, device code and
                            // device type; a null result cancels the write and returns null.
                            var input = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmData,
                                IsFirstTry = _isFirstTry,
                                SerialNumber = _appConfigurationService.GetOsmSerial(),
                                DeviceCode = _appConfigurationService.GetOsmDeviceCode(),
                                OsmDeviceType = _appConfigurationService.GetOsmDeviceType()
                            };
                            var vm = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            vm.ExtraInfo = extraInfo;
                            PasswordDialogParams output =
                                await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(vm, input, null, tokenSource.Token);
                            if (output == null)
                            {
                                viewModel.TokenSource.Cancel();
                            }
                            else
                            {
                                data = new OsmDataModel
                                {
                                    DeviceCode = output.DeviceCode,
                                    SerialNumber = output.SerialNumber
                                };
                            }

                            _isFirstTry = false;
                        }, true);

                        return data;
                    },
                    GetOsmPassword = async () =>
                    {
                        string result = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            // Prefilled with the stored OSM password. The flag is cleared after
                            // the first prompt so later prompts appear as retries.
                            var input = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmPassword,
                                IsFirstTry = _isFirstTryOsmPassword,
                                Password = _appConfigurationService.GetOsmPassword()
                            };
                            var vm = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            PasswordDialogParams output =
                                await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(vm, input, null, tokenSource.Token);
                            if (output == null)
                            {
                                viewModel.TokenSource.Cancel();
                            }
                            else
                            {
                                result = output.Password;
                            }

                            _isFirstTryOsmPassword = false;
                        }, true);

                        return result;
                    },
                    CheckFirmwareVersion = async (deviceFirmwareHex, connectedDevice) =>
                    {
                        bool continueOperation = false;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            // A device below the recommended firmware goes on only if the user
                            // confirms with Ok. The dialog shows the device type, the current
                            // version decoded from hex and the recommended version.
                            if (_firmwareService.NotCompatible(deviceFirmwareHex, connectedDevice.Properties.MinimumRecommendedFirmwareVersion))
                            {
                                ConfirmationDialogViewModel vm = DialogAssistant.AskUser(DialogType.FirmwareIncompatibleConfiguration,
                                    new[]
                                    {
                                        connectedDevice.Type.EnumDescriptionToString(),
                                        _firmwareService.ToString(deviceFirmwareHex.HexToUInt()),
                                        connectedDevice.Properties.MinimumRecommendedFirmwareVersion
                                    });
                                DialogResult result = await _navigationService.Navigate<DialogResult>(vm);
                                if (result == DialogResult.Ok)
                                {
                                    continueOperation = true;
                                }
                            }
                            else
                            {
                                continueOperation = true;
                            }
                        }, true);

                        return continueOperation;
                    },
                    AskDualSimWriteForSingleSim = async () =>
                    {
                        // Continues only when the user confirms with Ok that a dual SIM
                        // configuration may be written to a single SIM device.
                        bool continueOperation = false;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(
                            async () =>
                            {
                                ConfirmationDialogViewModel
                                    vm = DialogAssistant.AskUser(DialogType.DualSimIncompatible, null);
                                DialogResult result = await _navigationService.Navigate<DialogResult>(vm);
                                if (result == DialogResult.Ok)
                                {
                                    continueOperation = true;
                                }
                            }, true);

                        return continueOperation;
                    },
                    AddWarnings = warnings =>
                    {
                        // A null list is ignored; otherwise warnings are appended to the shared
                        // list and shown later by ShowWarningDialog.
                        if (warnings == null)
                        {
                            return;
                        }

                        foreach (string warning in warnings)
                        {
                            _warnings.Add(warning);
                        }
                    }
                }
            };
        }

        private void WriteSmartDevice(ProgressDialogViewModel viewModel, CancellationTokenSource token)
        {
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            // No service code is passed here; any code needed comes later through the GetSnapCode
            // callback.
            _currentWriteModel = GetBasicWriteMemoryInputModel(viewModel, token, null);

            connectionService.WriteSmartDeviceData(_currentWriteModel, SmartDeviceSections);

            // Turns a cancellation made during the write, for example by a dismissed password
            // dialog, into an OperationCanceledException for the caller.
            viewModel.TokenSource.Token.ThrowIfCancellationRequested();
        }

        private void WriteSmartScene(ProgressDialogViewModel viewModel, CancellationTokenSource token)
        {
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            _currentWriteModel = GetBasicWriteMemoryInputModel(viewModel, token, null);

            // Casts by position: a wrong element type turns into null instead of throwing.
            connectionService.TestSmartHomeScene(_currentWriteModel, SmartSceneData.ElementAt(0) as string,
                SmartSceneData.ElementAt(1) as IEnumerable<TclAction>);

            viewModel.TokenSource.Token.ThrowIfCancellationRequested();
        }

        private void WriteConfiguration(ProgressDialogViewModel viewModel, CancellationTokenSource token, string serviceCode)
        {
            // Date supplies the day and Time the clock, as local time; Time must have a value, or
            // reading Time.Value throws.
            var selectedDate = new DateTime(Date.Year, Date.Month, Date.Day,
                Time.Value.Hour, Time.Value.Minute, Time.Value.Second,
                DateTimeKind.Local);

            if (!IsOnlyTimeUpdate)
            {
                IDevice deviceToBeWritten = _deviceService.GetDeviceClone(_context.CurrentContext);
                // A partial write starts from a clone of the device's own config and copies only
                // the ticked groups from the edited copy. For example, with only users ticked,
                // settings and devices stay as read from the device. When all three are ticked the
                // whole edited clone is used.
                if (!_isConfigWritten.Checked || !_isUsersWritten.Checked || !_isDevicesWritten.Checked)
                {
                    var config = _configurationService.GetConfigClone(_context.DeviceContext.Config);
                    if (_isConfigWritten.Checked)
                    {
                        _snapService.UpdateConfigPart(config, GaltaLio.Domain.MemoryMap.Params.ParamGroup.Settings,
                            _context.CurrentContext.Config);
                    }

                    if (_isUsersWritten.Checked)
                    {
                        _snapService.UpdateConfigPart(config, GaltaLio.Domain.MemoryMap.Params.ParamGroup.Users,
                            _context.CurrentContext.Config);
                    }

                    if (_isDevicesWritten.Checked)
                    {
                        _snapService.UpdateConfigPart(config, GaltaLio.Domain.MemoryMap.Params.ParamGroup.DevicesWithZone,
                            _context.CurrentContext.Config);
                    }

                    deviceToBeWritten.Config = config;
                }

                // The device context becomes the data to write; the caller restores the backup if
                // the write fails.
                _context.DeviceContext = deviceToBeWritten;
            }

            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

            _currentWriteModel = GetBasicWriteMemoryInputModel(viewModel, token, serviceCode);
            // Skips reading the configuration back for time-only style writes or when re-reading
            // is switched off.
            _currentWriteModel.ConfigurationReReadSkip = ShouldReadConfiguration || !_configurationService.ConfigurationReRead;
            connectionService.WriteConfiguration(_currentWriteModel, selectedDate);
            
            viewModel.TokenSource.Token.ThrowIfCancellationRequested();
        }

        /// <summary>
        /// Ends the connection only for wired coordinator links, on a worker thread. Errors are
        /// swallowed, and being async void, callers do not wait for it to finish.
        /// </summary>
        private async void CloseConnection()
        {
            if (_appConfigurationService.GetConnectionType() == ConnectionType.WiredCoordinator)
            {
                var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

                try
                {
                    await Task.Run(() => { connectionService.EndConnection(true); });
                }
                catch
                {
                }
            }
        }

        private async void CloseDialog()
        {
            await CloseCommand();
        }
    }
}
