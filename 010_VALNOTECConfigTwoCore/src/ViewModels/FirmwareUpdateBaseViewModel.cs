/*
 * Runs a device firmware update from a dialog and reports its progress, errors and result through
 * bindable properties. Update checks the configuration port, resets the steps, then runs
 * TryUpdateFirmware on a worker task. TryUpdateFirmware calls UpdateFirmware, which hands the
 * resolved connection service a FirmwareUpdateInputModel whose callbacks move CurrentStep and
 * Progress and show access-code, OSM and compatibility dialogs on the main thread. Exceptions
 * become ErrorText and ErrorCaught, and a wrong access code leads to a prompt and a recursive
 * retry. TokenSource, caughtCancellation and the two first-try flags are shared across these
 * calls, and Steps must hold at least one step before Update runs. LoadFirmwarePack separately
 * turns a zip with a manifest.json into a FirmwarePack.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.Base;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using ConnectionSettingsSavedMessage = BrabeTia.MvvmApp.Messages.ConnectionSettingsSavedMessage;
using Resource = GaltaLio.Resources.Resource;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    [SuppressMessage("ReSharper", "ExceptionNotDocumented")]
    [SuppressMessage("ReSharper", "ExceptionNotDocumentedOptional")]
    public abstract class FirmwareUpdateBaseViewModel : BaseDialogViewModel, IFirmwareUpdateViewModel
    {
        #region Fields

        private int _progress;
        private UniversalValue _currentStep;
        private IList<ProgressStep> _steps;
        private bool _inProgress;
        private bool _isFinished;
        private string _errorText;
        private string _cancelText = Resource.Close;
        private bool _displayConnectionButton;
        protected IConnectionService _connectionService;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly IFirmwareService _firmwareService;
        private readonly ISerialPortChecker _serialPortChecker;
        /// <summary>
        /// Set to true at the start of each Update and to false after the first OSM password
        /// dialog, so only that first dialog opens in first-try mode.
        /// </summary>
        private bool _isFirstTryOsmPassword;
        /// <summary>
        /// Shared by the OSM data dialog, the firmware code prompt and the IsFirstTryConnection
        /// input, so whichever prompt runs first clears it for all later ones in the same Update.
        /// </summary>
        private bool _isFirstTry;
        /// <summary>
        /// Set when a cancellation passes through TryUpdateFirmware or Update. While it is set, the
        /// generic error text and the connection close in TryUpdateFirmware's finally are skipped,
        /// because the cancel path closes the connection itself.
        /// </summary>
        private bool caughtCancellation = false;

        /// <summary>
        /// Kept so that CloseCommand can remove the strong subscription that Initialize creates.
        /// </summary>
        private MvxSubscriptionToken _connectionSettingsToken;

        #endregion

        #region Properties

        public int Progress
        {
            get => _progress;

            set => SetProperty(ref _progress, value);
        }

        public UniversalValue CurrentStep
        {
            get => _currentStep;

            // The feedback callback calls this setter from the connection service's thread. _steps
            // must already be set, since SetCurrentStep is called on it without a null check.
            set
            {
                SetProperty(ref _currentStep, value);
                _steps.SetCurrentStep(value);
                RaisePropertyChanged(() => Steps);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public IList<ProgressStep> Steps
        {
            get => _steps;

            set => SetProperty(ref _steps, value);
        }

        /// <summary>
        /// True only while a current step exists, the run is not finished, that step's ParamAsBool
        /// is true and no error text is set; an empty ErrorText counts as no error.
        /// </summary>
        public bool IsIndeterminate => CurrentStep != null && !IsFinished && CurrentStep.ParamAsBool &&
                                       string.IsNullOrEmpty(ErrorText);

        public bool InProgress
        {
            get => _inProgress;

            set
            {
                // Starting a run clears IsFinished, and each change flips the cancel button
                // between Stop and Close and refreshes StepsVisible.
                if (value)
                {
                    IsFinished = false;
                }

                WindowHelper.FirmwareUpdating = value;
                SetProperty(ref _inProgress, value);
                CancelText = value ? Resource.Stop : Resource.Close;
                RaisePropertyChanged(() => StepsVisible);
            }
        }

        public bool IsFinished
        {
            get => _isFinished;

            set
            {
                SetProperty(ref _isFinished, value);
                RaisePropertyChanged(() => StepsVisible);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public string CancelText
        {
            get => _cancelText;

            set => SetProperty(ref _cancelText, value);
        }

        public string ErrorText
        {
            get => _errorText;

            set
            {
                SetProperty(ref _errorText, value);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public bool DisplayConnectionButton
        {
            get => _displayConnectionButton;

            set => SetProperty(ref _displayConnectionButton, value);
        }

        public override string Title => Resource.FirmwareUpdate;

        public bool ErrorCaught { get; private set; }

        /// <summary>
        /// Change notifications for this value are raised only by the InProgress and IsFinished
        /// setters, not when ErrorCaught is assigned.
        /// </summary>
        public bool StepsVisible => (ErrorCaught || InProgress || IsFinished);

        #endregion

        protected FirmwareUpdateBaseViewModel(IAppConfigurationService appConfigurationService,
            IFirmwareService firmwareService, ISerialPortChecker serialPortChecker)
        {
            _appConfigurationService = appConfigurationService;
            _firmwareService = firmwareService;
            _serialPortChecker = serialPortChecker;
        }

        public override Task Initialize()
        {
            var baseTask = base.Initialize();
            // Each saved connection-settings message fires Retry, so a subscriber can restart the
            // update after the user changes settings.
            _connectionSettingsToken = _messenger.SubscribeOnMainThread<ConnectionSettingsSavedMessage>(ConnectionSettingsSaved, MvxReference.Strong);
            return baseTask;
        }

        private void ConnectionSettingsSaved(ConnectionSettingsSavedMessage obj)
        {
            try
            {
                // Any exception thrown by a Retry handler is swallowed here.
                Retry?.Invoke();
            }
            catch
            {
            }
        }

        public override async Task CloseCommand()
        {
            // Unsubscribing first stops a settings save from triggering Retry while the dialog is
            // shutting down.
            _messenger.Unsubscribe<ConnectionSettingsSavedMessage>(_connectionSettingsToken);
            await Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>().ExecuteOnMainThreadAsync(async () =>
            {
                CloseConnection();

                // Cancelling trips the token that Update passed to Task.Run, to the continuation
                // and to the connection service.
                TokenSource?.Cancel();

                // While an update is running, this call only cancels and closes the connection.
                // The dialog itself closes on a later call, after InProgress is false again.
                if (!InProgress)
                {
                    await _navigationService.Close(this);
                    Closing?.Invoke();
                }
            }).ConfigureAwait(true);
        }

        public event Action Closing;
        public event Action Retry;

        /// <summary>
        /// Updates the Steps Collection.
        /// </summary>
        protected void UpdateSteps()
        {
            // Stores the resolved service in the field, then builds one progress step per
            // connection step of the firmware-update task type.
            _connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            Steps = _connectionService.GetConnectionSteps(ConnectionTaskType.UpdateFirmware).ToProgressSteps();
        }

        public override void Prepare()
        {
            base.Prepare();
            InProgress = false;
            ErrorCaught = false;
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            InProgress = false;
            ErrorCaught = false;
            ErrorText = null;
            CancelText = Resource.Close;
        }

        /// <summary>
        /// Updates the firmware.
        /// </summary>
        /// <param name="firmwareData">Firmware data array.</param>
        /// <param name="tokenSource">CancellationTokenSource, if need to be created outside.</param>
        /// <param name="firmwarePack">The firmware pack containing the files to which firmware was set.</param>
        /// <param name="closeAction">Action to close hosting window, if it is some type of different window then firmware dialog (for example CreateTrackingPocket).</param>
        protected virtual async Task Update(byte[] firmwareData, FirmwarePack firmwarePack = null, CancellationTokenSource tokenSource = null,
            Action closeAction = null)
        {
            // Resets the per-run flags, so the first prompt of each run opens in first-try mode
            // and earlier cancellations are not remembered.
            caughtCancellation = false;
            _isFirstTry = true;
            _isFirstTryOsmPassword = true;
            var firmwareUpdateResult = false;

            // Returns before InProgress or the steps change, so an occupied port leaves the dialog
            // as it was and shows only an info box.
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                                     Resource.DeviceIsOccupied, Resource.FirmwareUpdate)
                                 .ConfigureAwait(true);
                return;
            }

            ErrorCaught = false;
            InProgress = true;
            // A caller-supplied source lets an outside window cancel the update. Otherwise each
            // run gets a new one.
            TokenSource = tokenSource ?? new CancellationTokenSource();

            Steps.First().IsCurrent = true;
            ResetProgress();

            try
            {
                // The update runs on the thread pool, and the continuation then checks the
                // outcome. If the token is cancelled first, the unwrapped task ends cancelled and
                // the await throws TaskCanceledException.
                await
                    Task.Run(async () =>
                            {
                                firmwareUpdateResult = await TryUpdateFirmware(firmwareData, firmwarePack, closeAction);
                            }, TokenSource.Token)
                        .ContinueWith(async t =>
                        {
                            // A TaskCanceledException thrown inside TryUpdateFirmware ends the
                            // async lambda's task as Canceled. It is rethrown here so the catch
                            // below handles it.
                            if (t.IsCanceled)
                            {
                                throw new TaskCanceledException(t);
                            }

                            // The non-short-circuit OR marks a failure only when neither
                            // cancellation nor success happened. Example: the result is false and
                            // no cancel was requested, so !(false | false) is true and the current
                            // step is flagged failed.
                            if (!(TokenSource.Token.IsCancellationRequested | firmwareUpdateResult))
                            {
                                Steps.First(s => s.IsCurrent).IsFailed = true;
                                ErrorCaught = true;
                            }

                            // On success the hosting window's close action runs before every step
                            // is marked done.
                            if (firmwareUpdateResult)
                            {
                                closeAction?.Invoke();
                                CorrectFinishAcion();
                            }
                        }, TokenSource.Token).Unwrap();
            }
            catch (TaskCanceledException)
            {
                // CloseCommand cancels and closes the connection but does not navigate away,
                // because InProgress is still true here.
                caughtCancellation = true;
                await CloseCommand();
                if (!string.IsNullOrEmpty(ErrorText))
                {
                    ErrorCaught = true;
                }
            }
            finally
            {
                // Runs on every outcome. Clearing InProgress restores the Close label and leaves
                // the next CloseCommand free to close the dialog.
                CloseConnection();
                InProgress = false;
            }
        }

        private void CorrectFinishAcion()
        {
            // Clears any failed or current marks left by earlier attempts, so every step shows as
            // done.
            foreach (var step in Steps)
            {
                step.IsDone = true;
                step.IsCurrent = false;
                step.IsFailed = false;
            }

            Progress = 100;
            IsFinished = true;
            _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.FirmwareUpdatedSuccessfully)));
        }

        /// <summary>
        /// Tries to update the firmware.
        /// </summary>
        /// <param name="firmwareData">Firmware data array.</param>
        /// <param name="firmwarePack">The firmware pack containing the files to which firmware was set.</param>
        /// <param name="closeAction">Action to close hosting window, if it is some type of different window then Firmware dialog (for example CreateTrackingPocket).</param>
        /// <param name="firmwareCode">Firmware code to check.</param>
        private async Task<bool> TryUpdateFirmware(byte[] firmwareData, FirmwarePack firmwarePack = null, Action closeAction = null, string firmwareCode = null)
        {
            // This becomes true only when UpdateFirmware returns without throwing.
            var firmwareUpdateResult = false;

            try
            {
                // This call is synchronous on the worker thread, so every dialog it triggers is
                // awaited inside the service before it returns.
                UpdateFirmware(firmwareData, firmwarePack, TokenSource.Token, firmwareCode);
                firmwareUpdateResult = true;
            }
            // access code exception (the serial and server connections report it as a firmware update exception)
            catch (Exception e) when (e is WrongCodeException || (e as FirmwareUpdateException)?.IsWrongCode == true)
            {
                // ask for firmware code
                firmwareCode = await AskForFirmwareCode() ?? throw new TaskCanceledException();
                // Each wrong code prompts again and recurses with the new code, with no fixed
                // limit on attempts. The retry's result becomes this call's result.
                firmwareUpdateResult = await TryUpdateFirmware(firmwareData, firmwarePack, closeAction, firmwareCode);
                // After a failed retry this level sets the generic message, replacing any more
                // specific text that the inner call set.
                if (firmwareUpdateResult == false && !TokenSource.IsCancellationRequested)
                {
                    ErrorCaught = true;
                    ErrorText = Resource.ProblemWithFirmwareUpdate;
                }
            }
            // osm exceptions
            catch (NoOsmException)
            {
                ErrorCaught = true;
                ErrorText = Resource.OsmConnectionError;
            }
            catch (WrongOsmCodeException)
            {
                ErrorCaught = true;
                ErrorText = Resource.WrongOsmData;
            }
            catch (WrongOsmSerialException)
            {
                ErrorCaught = true;
                ErrorText = Resource.WrongOsmData;
            }
            // other connection exceptions
            catch (MemoryOverflowException)
            {
                ErrorCaught = true;
                ErrorText = Resource.TooLargeFileSize;
            }
            catch (TaskCanceledException e)
            {
                // Rethrown so that the task run by Update ends cancelled instead of returning
                // false.
                caughtCancellation = true;
                throw;
            }
            catch (Exception e)
            {
                // After a cancellation, further errors are not shown, so a user stop does not look
                // like a failure.
                if (!caughtCancellation)
                {
                    ErrorCaught = true;
                    ErrorText = Resource.ProblemWithFirmwareUpdate;
                }
            }
            finally
            {
                // The cancellation path closes the connection through CloseCommand in Update, so
                // it is closed here only otherwise.
                if (!caughtCancellation)
                {
                    CloseConnection();
                }
            }

            return firmwareUpdateResult;
        }

        private void UpdateFirmware(byte[] firmwareData, FirmwarePack firmwarePack, CancellationToken token, string firmwareCode)
        {
            // The service is resolved on every call, so a connection change between attempts is
            // picked up.
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            FirmwareUpdateInputModel updateData = new FirmwareUpdateInputModel
            {
                Token = token,
                IsFirstTryConnection = _isFirstTry,
                FirmwareData = firmwareData,
                FirmwarePack = firmwarePack,
                FirmwareCode = firmwareCode,
                ConnectionFeedback = new ConnectionFeedbackModel
                {
                    UpdateStepNumber = e => CurrentStep = e,
                    ChangeProgressValue = e => Progress = e,
                    ReceivedMessageFromDevice = () => { },
                    GetOsmData = async ex =>
                    {
                        // The message matches the exception that made the service ask again. Any
                        // other exception type, or none, leaves it empty.
                        string extraInfo = string.Empty;
                        switch (ex)
                        {
                            case ConnectionException _:
                                extraInfo = Resource.ProblemWithSerialNumber;
                                break;
                            case WrongCodeException _:
                                extraInfo = Resource.InvalidAccessCode;
                                break;
                            case DeviceTemporarilyBlockedException _:
                                extraInfo = Resource.DeviceIsTemporarilyBlocked;
                                break;
                        }

                        OsmDataModel osmDataModel = null;
                        // The dialog must run on the main thread. The service's thread waits here
                        // until the user answers.
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            PasswordDialogParams arg = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmData,
                                IsFirstTry = _isFirstTry,
                                SerialNumber = _appConfigurationService.GetOsmSerial(),
                                DeviceCode = _appConfigurationService.GetOsmDeviceCode(),
                                OsmDeviceType = _appConfigurationService.GetOsmDeviceType()
                            };

                            PasswordDialogViewModel viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            viewModel.ExtraInfo = extraInfo;
                            viewModel.HostingModel = this;
                            var result = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, arg, token: token);

                            // A dismissed dialog cancels the whole update, and null is returned to
                            // the service.
                            if (result == null)
                            {
                                TokenSource.Cancel();
                            }
                            else
                            {
                                osmDataModel = new OsmDataModel
                                {
                                    DeviceCode = result.DeviceCode,
                                    SerialNumber = result.SerialNumber
                                };
                            }

                            // Later OSM or code prompts in this run show as repeat attempts.
                            _isFirstTry = false;
                        }, true);

                        return osmDataModel;
                    },
                    GetOsmPassword = async () =>
                    {
                        string osmPassword = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            PasswordDialogParams arg = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmPassword,
                                IsFirstTry = _isFirstTryOsmPassword,
                                Password = _appConfigurationService.GetOsmPassword()
                            };
                            PasswordDialogViewModel viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            viewModel.HostingModel = this;
                            // Navigation gets the update token, so a cancel from elsewhere can end
                            // the dialog.
                            PasswordDialogParams result = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, arg, token: token);

                            if (result == null)
                            {
                                TokenSource.Cancel();
                            }
                            else
                            {
                                osmPassword = result.Password;
                            }

                            _isFirstTryOsmPassword = false;
                        }, true);

                        return osmPassword;

                    },
                    CheckFirmwareVersion = async (deviceFirmware, connectedDevice) =>
                    {
                        bool continueOperation = false;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            // The user is asked only when the firmware is not compatible with the
                            // device's minimum recommended version. Only an Ok answer lets the
                            // update go on, and any other answer returns false to the service.
                            if (_firmwareService.NotCompatible(deviceFirmware, connectedDevice.Properties.MinimumRecommendedFirmwareVersion))
                            {
                                var confirmationDialogViewModel = DialogAssistant.AskUser(DialogType.FirmwareIncompatibleConfiguration,
                                    new[]
                                    {
                                        Functions.EnumDescriptionToString(connectedDevice.Type), deviceFirmware,
                                        connectedDevice.Properties.MinimumRecommendedFirmwareVersion
                                    });
                                confirmationDialogViewModel.HostingModel = this;
                                var decision = await _navigationService.Navigate(confirmationDialogViewModel);
                                if (decision == DialogResult.Ok)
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
                    }
                }
            };

            // Exceptions from the service propagate to TryUpdateFirmware, which maps them to error
            // texts.
            connectionService.UpdateFirmware(updateData);
        }

        /// <summary>
        /// async void, so callers go on without waiting. It acts only for cable connections, and
        /// failures while ending the connection are ignored.
        /// </summary>
        private async void CloseConnection()
        {
            var connectionType = _appConfigurationService.GetConnectionType();

            if (connectionType == ConnectionType.Cable)
            {
                var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

                try
                {
                    await Task.Run(() => connectionService.EndConnection(true));
                }
                catch
                {
                }
            }
        }

        public async void ShowConnectionSettingsCommand()
        {
            // The message is published before the settings dialog opens. Saving in that dialog
            // sends ConnectionSettingsSavedMessage, which fires Retry.
            _messenger.Publish(new DoEventsMessage(this));
            BaseDialogViewModel connectionSettingsViewModel = (BaseDialogViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            await _navigationService.Navigate(connectionSettingsViewModel);
        }

        /// <summary>
        /// Displays the error message.
        /// </summary>
        /// <param name="message">Message to show.</param>
        /// <param name="displayConnection">If set to <c>true</c> display connection settings button.</param>
        public void DisplayErrorInfo(string message, bool displayConnection = true)
        {
            // Also makes StepsVisible true, although no change notification is raised for it here.
            ErrorCaught = true;
            ErrorText = message;
            DisplayConnectionButton = displayConnection;
        }

        /// <summary>
        /// Asks for firmware code.
        /// </summary>
        /// <returns>Asynchronous operation result. Firmware code.</returns>
        private async Task<string> AskForFirmwareCode()
        {
            string code = null;
            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
            {
                PasswordDialogParams arg = new PasswordDialogParams
                {
                    DialogType = PasswordDialogType.FirmwareCode,
                    IsFirstTry = _isFirstTry
                };
                PasswordDialogViewModel viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                viewModel.HostingModel = this;
                // No cancellation token is passed, so this prompt stays open until the user
                // answers, even if the update is stopped.
                var result = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, arg);
                // The code is read from the DeviceCode field. A dismissed dialog gives null, which
                // TryUpdateFirmware turns into cancellation.
                code = result?.DeviceCode;
                _isFirstTry = false;
            }, true);

            return code;
        }

        /// <summary>
        /// Resets the progress.
        /// </summary>
        protected void ResetProgress()
        {
            ErrorCaught = false;
            ErrorText = string.Empty;
            DisplayConnectionButton = false;
            // Every flag is cleared before the first step is made current again, so no mark from
            // an earlier run is left.
            foreach (var step in Steps)
            {
                step.IsCurrent = false;
                step.IsDone = false;
                step.IsFailed = false;
            }

            Steps.First().IsCurrent = true;
            Progress = 0;
        }

        /// <summary>
        /// Loads the firmware zip pack creation from file.
        /// </summary>
        /// <param name="filePath">The file path.</param>
        /// <returns>Constructed Firmware Pack with loaded manifest and file data.</returns>
        public FirmwarePack LoadFirmwarePack(string filePath)
        {
            // Any failure returns null: a missing or unreadable file, no manifest.json (opening a
            // null entry throws), an entry missing from the manifest, or two entries mapping to
            // the same pack file.
            try
            {
                using (var firmwareArchive = ZipFile.OpenRead(filePath))
                {
                    // The manifest name match is case-insensitive and uses the full path, so a
                    // manifest.json inside a folder does not match.
                    var manifestEntry = firmwareArchive.Entries.FirstOrDefault(e =>
                        e.FullName.Equals("manifest.json", StringComparison.InvariantCultureIgnoreCase));
                    var firmwareManifest = GetFirmwareManifest(manifestEntry);
                    var dictionary = new Dictionary<FirmwarePackFile, byte[]>();
                    // Every other entry must be described by the manifest, otherwise the
                    // FormatException below rejects the whole pack.
                    foreach (var entry in firmwareArchive.Entries.Except(new[] {manifestEntry}).ToArray())
                    {
                        using (var ms = new MemoryStream())
                        {
                            // Each entry is copied fully into memory, so the pack holds all file
                            // data at once.
                            entry.Open().CopyTo(ms);
                            var bytes = ms.ToArray();
                            var file = firmwareManifest.FirmwareFileEntryFromPath(entry.FullName);
                            if (file == null)
                            {
                                throw new FormatException();
                            }

                            dictionary.Add(file, bytes);
                        }
                    }

                    return new FirmwarePack(firmwareManifest, dictionary);
                }
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Gets the firmware manifest from the firmware zip pack file.
        /// </summary>
        /// <param name="manifestEntry">The firmware pack manifest json file entry.</param>
        /// <returns>Firmware manifest to aggregate with firmware pack.</returns>
        private FirmwarePackManifest GetFirmwareManifest(ZipArchiveEntry manifestEntry)
        {
            JsonSerializeService serializer = new JsonSerializeService();
            // The manifest is read as UTF-8 text and deserialized into the manifest type.
            var manifestContent = new StreamReader(manifestEntry.Open(), Encoding.UTF8).ReadToEnd();
            var manifest = serializer.Deserialize<FirmwarePackManifest>(manifestContent);
            return manifest;
        }
    }
}
