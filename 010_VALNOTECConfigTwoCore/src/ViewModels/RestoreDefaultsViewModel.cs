using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice.Models;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Right-menu entry that puts the connected panel back to its factory configuration: after a
    /// confirmation, the blank template of the panel's type is sent through
    /// IConnectionService.RestoreDefaults, in a progress dialog like reading and writing. The
    /// template is that of the configuration in memory (the program's default device when there
    /// is none); when the panel turns out to be of another type, its own template is sent instead.
    /// Not offered over the OSM server, which does not support it.
    /// </summary>
    public class RestoreDefaultsViewModel : BaseViewModel
    {
        private readonly IDataContext _context;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly ISerialPortChecker _serialPortChecker;
        private readonly IDeviceService _deviceService;
        private readonly IAssetsService _assetsService;
        private readonly ProgressDialogViewModel _progressDialog;

        private bool _codeError;
        private bool _deviceTemporarilyBlocked;
        private bool _isFirstTry;

        public override string Title => Resource.DefaultsRestoral;

        public RestoreDefaultsViewModel(IDataContext context, IAppConfigurationService appConfigurationService,
            ISerialPortChecker serialPortChecker, IDeviceService deviceService, IAssetsService assetsService)
        {
            _context = context;
            _appConfigurationService = appConfigurationService;
            _serialPortChecker = serialPortChecker;
            _deviceService = deviceService;
            _assetsService = assetsService;

            _progressDialog = Mvx.IoCProvider.IoCConstruct<ProgressDialogViewModel>();
            _progressDialog.Title = Resource.RestoringDefaults;
            _progressDialog.CancelText = Resource.Cancel1;
        }

        /// <summary>
        /// Retry entry point of the progress dialog; the dialog is still open then.
        /// </summary>
        public async void RestoreCommand()
        {
            await StartRestoreDefaults();
        }

        public async Task RestoreDefaultsCommand()
        {
            if (_appConfigurationService.GetConnectionType() == ConnectionType.OsmServer)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.RestoreDefaultsOsmServerConnectionNotSupported, Title, false, false);
                return;
            }

            var confirmation = Mvx.IoCProvider.IoCConstruct<RestoreDefaultsDialogViewModel>();
            confirmation.ConfirmationMessage = Resource.RestoreDefaultsConfirmationTemplate;
            if (!await _navigationService.Navigate(confirmation, false))
                return;

            await StartRestoreDefaults();
        }

        private async Task<bool> StartRestoreDefaults()
        {
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, Title, false, false);
                return false;
            }

            _isFirstTry = true;
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            var deviceType = (_context.CurrentContext ?? new Cpx300w()).Type;

            _progressDialog.Steps = connectionService.GetConnectionSteps(ConnectionTaskType.RestoreDefault).ToProgressSteps();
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
                    result = await TryRestoreDefaults(connectionService, deviceType);
                }, token).ContinueWith(async t =>
                {
                    if (token.IsCancellationRequested || result)
                    {
                        _progressDialog.ShowRetry = false;
                        await _progressDialog.CloseCommand();
                    }
                    else
                    {
                        _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                        _progressDialog.ShowRetry = true;
                        _progressDialog.RetryAction = RestoreCommand;
                    }

                    if (result)
                        _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.DefaultsRestoralSuccessful)));
                }, token);
            }
            catch (TaskCanceledException)
            {
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
                result = false;
            }

            return result;
        }

        /// <summary>
        /// One attempt; known refusals are answered as in ReadConfigurationViewModel (a new code,
        /// the panel's own type) and the attempt is made again. Any other failure is shown in the
        /// progress dialog.
        /// </summary>
        private async Task<bool> TryRestoreDefaults(IConnectionService connectionService, DeviceType deviceType)
        {
            try
            {
                var blankDevice = _deviceService.DeserializeDevice(deviceType,
                    _assetsService.GetResourceTextAssets(DeviceFactory.GetBlankDevice(deviceType).Properties.BlankFileName));
                connectionService.RestoreDefaults(GetWriteMemoryInputModel(blankDevice));
                _progressDialog.TokenSource.Token.ThrowIfCancellationRequested();
                return true;
            }
            catch (WrongDeviceTypeException ex) when (ex.WrongType != deviceType)
            {
                return await TryRestoreDefaults(connectionService, ex.WrongType);
            }
            catch (ConnectionException)
            {
                _codeError = true;
                return await TryRestoreDefaults(connectionService, deviceType);
            }
            catch (WrongCodeException ex)
            {
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, deviceType, null);
                return await TryRestoreDefaults(connectionService, deviceType);
            }
            catch (DeviceTemporarilyBlockedException ex)
            {
                _deviceTemporarilyBlocked = true;
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, deviceType, null);
                return await TryRestoreDefaults(connectionService, deviceType);
            }
            catch (TaskCanceledException)
            {
                throw;
            }
            catch (System.OperationCanceledException)
            {
                throw new TaskCanceledException();
            }
            catch (System.Exception e)
            {
                _logger.Error($"Can not restore defaults {e}");
                _progressDialog.DisplayErrorInfo(e is DefaultsRestoralLockException ? Resource.DefaultsRestoralLocked : Resource.ProblemWithRestoringDefaults);
                return false;
            }
        }

        private WriteMemoryInputModel GetWriteMemoryInputModel(IDevice blankDevice)
        {
            return new WriteMemoryInputModel
            {
                Token = _progressDialog.TokenSource.Token,
                IsFirstTryConnection = _isFirstTry,
                Device = blankDevice,
                ConnectionFeedback = new ConnectionFeedbackModel
                {
                    UpdateStepNumber = e => _progressDialog.CurrentStep = e,
                    ChangeProgressValue = e => _progressDialog.Progress = e,
                    ReceivedMessageFromDevice = () => { },
                    GetSnapCode = async (serialNumber, deviceType) =>
                    {
                        var code = _codeError ? null : _appConfigurationService.GetServiceOrInstallerCode(serialNumber, deviceType);
                        if (code == null)
                        {
                            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                            {
                                var parameters = new PasswordDialogParams
                                {
                                    SerialNumber = serialNumber.ToString(),
                                    IsFirstTry = _isFirstTry,
                                    DialogType = _deviceTemporarilyBlocked ? PasswordDialogType.DeviceTemporarilyBlocked : PasswordDialogType.ServiceOrInstallerCode,
                                    DeviceType = deviceType
                                };
                                var viewModel = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                                var result = await _navigationService.Navigate<PasswordDialogParams, PasswordDialogParams>(viewModel, parameters, null, _progressDialog.TokenSource.Token);
                                if (result == null || result.DeviceCode == null)
                                    _progressDialog.TokenSource.Cancel();
                                else
                                    code = result.DeviceCode;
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
                    }
                }
            };
        }
    }
}
