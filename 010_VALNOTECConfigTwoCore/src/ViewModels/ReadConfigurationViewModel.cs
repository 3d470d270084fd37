/*
 * Reads either a device's whole configuration or the data of one smart device through the
 * connection service, while a shared progress dialog shows steps, progress and a retry button.
 * Each public entry point first resets the per-read flags. It then refuses to start when the
 * configuration port is busy, shows the dialog and runs TryReadConfiguration on the thread pool.
 * TryReadConfiguration retries after code, connection and signal errors. The callbacks built in
 * GetBasicConnectionFeedbackModel let the connection layer ask the user for codes, OSM data and
 * passwords on the main thread. The catches and the callbacks communicate through fields such as
 * _codeError, _deviceTemporarilyBlocked and the first-try flags, so reads that overlapped would
 * share them. After every attempt an Ethernet connection is ended.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Connection;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ReadConfigurationViewModel : BaseViewModel, IContextChecker
    {
        #region Fields

        /// <summary>
        /// Tells the OSM password dialog whether this is the first attempt. It is set back to true
        /// when each read starts and cleared after the first such prompt.
        /// </summary>
        private bool _isFirstTryOsmPassword = true;
        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly IEventMonitoringService _eventService;
        private readonly ISerialPortChecker _serialPortChecker;
        private readonly IConnectionService _connectionService;
        private readonly IDeviceService _deviceService;
        private readonly IConfigurationService _configurationService;

        /// <summary>
        /// Holds the result of the latest smart-device read and is returned by
        /// StartReadSmartDevice. It is replaced by a new empty list at the start of each smart
        /// read, so it stays empty when that read fails or is cancelled.
        /// </summary>
        private ICollection<SectionValue> _smartDeviceReadData;
        /// <summary>
        /// Arguments of the last smart read. They are kept here so that ReadSmartCommand, used as
        /// the retry action, can repeat the read.
        /// </summary>
        private uint _smartDeviceReadId;
        private ICollection<int> _smartDeviceAdvancedIds;
        /// <summary>
        /// Set when a ConnectionException is caught, so that the next GetSnapCode call ignores the
        /// stored code and prompts the user. GetSnapCode resets it.
        /// </summary>
        private bool _codeError;
        /// <summary>
        /// Set after a DeviceTemporarilyBlockedException, so that the next code prompt uses the
        /// blocked-device dialog type. GetSnapCode resets it.
        /// </summary>
        private bool _deviceTemporarilyBlocked;
        /// <summary>
        /// Set when the read task is cancelled, and checked by the SignalException handler so that
        /// a cancelled read is not retried.
        /// </summary>
        private bool _caughtCancellation;
        /// <summary>
        /// Passed to the connection layer and to the code and OSM dialogs. It is cleared after the
        /// first such dialog, so later prompts show as repeat attempts.
        /// </summary>
        private bool _isFirstTry;
        private bool _isFirstServiceCodeTry;
        /// <summary>
        /// Created once and reused by every read. Its ShowRetry flag tells whether it is still on
        /// screen after a failed attempt.
        /// </summary>
        private readonly ProgressDialogViewModel _progressDialog;
        /// <summary>
        /// Extension modules that the read configuration needs. ReadConfiguration fills it, and the
        /// success message compares it with the device's own modules.
        /// </summary>
        private DeviceModules _readDeviceRequiredModules;

        #endregion Fields

        #region Properties

        public override string Title => Resource.ReadConfiguration;

        #endregion Properties

        #region Constructors

        public ReadConfigurationViewModel(
            IAppConfigurationService appConfigurationService,
            IDataContext context,
            IMemoryMapService memoryMapService,
            IEventMonitoringService eventService,
            ISerialPortChecker serialPortChecker,
            IConnectionService connectionService,
            IDeviceService deviceService,
            IConfigurationService configurationService
            )
        {
            _serialPortChecker = serialPortChecker;
            _connectionService = connectionService;
            _appConfigurationService = appConfigurationService;
            _context = context;
            _memoryMapService = memoryMapService;
            _configurationService = configurationService;
            _eventService = eventService;
            _connectionService = connectionService;
            _deviceService = deviceService;

            // The dialog starts with the generic connection steps, with the first step marked
            // current. StartReadSmartDevice later replaces these with the smart-read steps.
            _progressDialog = Mvx.IoCProvider.IoCConstruct<ProgressDialogViewModel>();
            _progressDialog.Title = Resource.ReadConfiguration;
            _progressDialog.CancelText = Resource.Cancel1;
            _progressDialog.Steps = _connectionService.GetConnectionSteps().ToProgressSteps();
            _progressDialog.Steps.First().IsCurrent = true;
        }

        #endregion Constructors

        #region Commands

        /// <summary>
        /// Declared async void so it can serve as the dialog's RetryAction. The boolean result of
        /// the read is dropped.
        /// </summary>
        public async void ReadCommand()
        {
            await StartReadConfigurationCommand();
        }

        /// <summary>
        /// Repeats the last smart read with the stored id and advanced ids. Because no mode is
        /// passed, the dialog mode becomes null, and the returned data is discarded.
        /// </summary>
        public async void ReadSmartCommand()
        {
            await StartReadSmartDevice(_smartDeviceReadId, _smartDeviceAdvancedIds);
        }

        #endregion Commands

        #region Methods

        /// <summary>
        /// Returns the sections read from one smart device, sorted by Type. It returns an empty
        /// collection when the port is busy, the read fails or the read is cancelled.
        /// </summary>
        public async Task<ICollection<SectionValue>> StartReadSmartDevice(uint id, ICollection<int> smartDeviceAdvancedIds, int? mode = null)
        {
            _isFirstTryOsmPassword = true;
            _isFirstServiceCodeTry = true;
            _caughtCancellation = false;
            _isFirstTry = true;

            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, Resource.ReadConfiguration, false);
                return new List<SectionValue>();
            }

            _progressDialog.Title = Resource.ReadDevice;
            _progressDialog.Steps = _connectionService.GetConnectionSteps(ConnectionTaskType.ReadSingleSmart).ToProgressSteps();
            _progressDialog.Steps.First().IsCurrent = true;
            _progressDialog.Mode = mode;
            _smartDeviceReadId = id;
            _smartDeviceAdvancedIds = smartDeviceAdvancedIds;
            _smartDeviceReadData = new List<SectionValue>();
            // When ShowRetry is set, the dialog is still open from a failed try, so it is reused
            // instead of being navigated to again.
            if (!_progressDialog.ShowRetry)
            {
                await _navigationService.Navigate(_progressDialog);
            }

            _progressDialog.ShowRetry = false;
            // Each attempt gets a new token source, because the cancel button and the dismissed
            // password dialogs cancel it and a cancelled source stays cancelled.
            _progressDialog.TokenSource = new CancellationTokenSource();
            var token = _progressDialog.TokenSource.Token;
            _progressDialog.Reset();
            bool result = false;
            try
            {
                // The read itself blocks, so it runs on the thread pool. The continuation then
                // closes the dialog on success or cancellation; otherwise it marks the current
                // step failed and offers ReadSmartCommand as the retry.
                await Task.Run(async () => {
                    result = await TryReadConfiguration(_progressDialog, readSmart: true);
                }, token).ContinueWith(async t => {
                    if (token.IsCancellationRequested || result)
                    {
                        _progressDialog.ShowRetry = false;
                        await _progressDialog.CloseCommand();
                    }
                    else
                    {
                        _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                        _progressDialog.ShowRetry = true;
                        _progressDialog.RetryAction = ReadSmartCommand;
                    }
                }, token);
            }
            catch (TaskCanceledException)
            {
                // Cancellation of the token surfaces here. Setting the flag stops further
                // SignalException retries, and the user gets a cancelled message.
                _caughtCancellation = true;
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
            }
            finally
            {
                // Runs after success, failure and cancellation alike.
                CloseConnection();
            }

            return _smartDeviceReadData;
        }

        public async Task<bool> StartReadConfigurationCommand()
        {
            // Captured before the read because it decides two things: whether the device context
            // is backed up, and whether a failure message is published.
            bool fromStartView = WindowHelper.InStartView;
            _isFirstTryOsmPassword = true;
            _isFirstServiceCodeTry = true;
            _caughtCancellation = false;
            _isFirstTry = true;
            // Cleared so that the success check does not compare against modules left from an
            // earlier read.
            _readDeviceRequiredModules = new DeviceModules();
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, null, Resource.DeviceIsOccupied, Resource.ReadConfiguration, false);
                return false;
            }

            if (!_progressDialog.ShowRetry)
            {
                await _navigationService.Navigate(_progressDialog);
            }

            _progressDialog.ShowRetry = false;
            _progressDialog.TokenSource = new CancellationTokenSource();
            var token = _progressDialog.TokenSource.Token;
            _progressDialog.Reset();
            // The clone is restored on failure, so a failed or cancelled read does not leave a
            // partly loaded device in DeviceContext. From the start view no clone is taken, so a
            // failure sets DeviceContext to null.
            var backupDeviceContext = fromStartView ? null : _deviceService.GetDeviceClone(_context.DeviceContext ?? _context.CurrentContext);
            bool result = false;

            try
            {
                await Task.Run(async () => {
                    result = await TryReadConfiguration(_progressDialog);
                }, token).ContinueWith(async t => {
                    if (token.IsCancellationRequested || result)
                    {
                        _progressDialog.ShowRetry = false;
                        await _progressDialog.CloseCommand();
                    }
                    else
                    {
                        _progressDialog.Steps.First(s => s.IsCurrent).IsFailed = true;
                        _progressDialog.ShowRetry = true;
                        _progressDialog.RetryAction = ReadCommand;
                    }

                    // On success, a device that supports extension modules gets a warning instead
                    // of the success message when it lacks any module its configuration requires.
                    if (result)
                    {
                        if (_context.CurrentContext.Properties.Support.ExtensionModules)
                        {
                            bool yes = _context.CurrentContext.Modules.ContainsAll(_readDeviceRequiredModules);
                            _messenger.Publish(new SnackBarMessage(this, yes ? SnackBarMessageFactory.CorrectMessage(Resource.ConfigurationWasReadSuccessfully) : SnackBarMessageFactory.WarringMessage(Resource.ConfigurationUsesExtensionModulesNotPresent)));
                        }
                        else
                        {
                            _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.ConfigurationWasReadSuccessfully)));
                        }
                    }
                }, token);
            }
            catch (TaskCanceledException)
            {
                _caughtCancellation = true;
                _progressDialog.ShowRetry = false;
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                await _progressDialog.CloseCommand();
            }
            finally
            {
                CloseConnection();
            }

            // result stays false both on errors and on cancellation, so both take this branch.
            if (!result)
            {
                if (fromStartView)
                {
                    _messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }
                _context.DeviceContext = backupDeviceContext;
                return result;
            }
            _messenger.Publish(new ConfigurationFullyInitializedMessage(this));

            return result;
        }

        /// <summary>
        /// Runs one read attempt and handles the recoverable errors by calling itself again. The
        /// read methods are synchronous, so the only awaits here are the retries and the
        /// service-code prompt. Other exceptions, including cancellation, propagate to the caller.
        /// </summary>
        private async Task<bool> TryReadConfiguration(ProgressDialogViewModel viewModel, bool readSmart = false, string serviceCode = null)
        {
            try
            {
                if (readSmart)
                {
                    ReadSmartDevice(viewModel, viewModel.TokenSource.Token);
                    _smartDeviceReadData = _smartDeviceReadData.OrderBy(d => d.Type).ToList();
                }
                else
                {
                    ReadConfiguration(viewModel, viewModel.TokenSource.Token, serviceCode);
                }
                return true;
            }
            catch (ConnectionException)
            {
                // Makes the next GetSnapCode ignore the stored code. A full read also asks for a
                // service code and passes it to the retry, which is null if that dialog returns
                // nothing; smart reads retry without one.
                _codeError = true;
                return await TryReadConfiguration(viewModel, readSmart, readSmart ? null : await AskForServiceCode());
            }
            catch (WrongCodeException ex)
            {
                // Drops the stored code for this serial number and device type, so the retry has
                // to prompt for a new one.
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, ex.DeviceType, null);
                return await TryReadConfiguration(viewModel, false);
            }
            catch (DeviceTemporarilyBlockedException ex)
            {
                // Besides dropping the stored code, this switches the next prompt to the
                // blocked-device dialog.
                _deviceTemporarilyBlocked = true;
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, ex.DeviceType, null);
                return await TryReadConfiguration(viewModel, false);
            }
            catch (SignalException)
            {
                // Retried only while no cancellation has been caught and no OSM password is
                // stored; otherwise the exception is rethrown.
                if (!_caughtCancellation && string.IsNullOrEmpty(_appConfigurationService.GetOsmPassword()))
                {
                    return await TryReadConfiguration(viewModel);
                }
                else
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Shows the service code dialog on the main thread and returns the entered code, or null
        /// when the dialog gives no result. Only the first prompt in each read is marked as a first
        /// try.
        /// </summary>
        private async Task<string> AskForServiceCode()
        {
            string code = null;
            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () => {
                var parameters = new PasswordDialogParams
                {
                    DialogType = PasswordDialogType.ServiceCode,
                    IsFirstTry = _isFirstServiceCodeTry
                };
                var confirmation = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                confirmation.HostingModel = HostingModel;
                var result = await _navigationService.Navigate(confirmation, parameters);
                code = result?.DeviceCode;
                _isFirstServiceCodeTry = false;
            });
            return code;
        }

        /// <summary>
        /// Builds the input for a connection-service read. It carries the mode and token from the
        /// progress dialog, the service code and callbacks that the connection layer uses to update
        /// the steps and progress and to ask the user for credentials. The token argument is used
        /// only when navigating to the dialogs.
        /// </summary>
        private ReadMemoryInputModel GetBasicConnectionFeedbackModel(ProgressDialogViewModel viewModel, CancellationToken token, string serviceCode)
        {
            return new ReadMemoryInputModel()
            {
                Mode = viewModel.Mode,
                Token = viewModel.TokenSource.Token,
                IsFirstTryConnection = _isFirstTry,
                ServiceCode = serviceCode,
                ConnectionFeedback = new ConnectionFeedbackModel()
                {
                    UpdateDeviceSteps = e => {
                        viewModel.SetVisibilityForDevice(e);
                    },
                    UpdateStepNumber = e => {
                        viewModel.CurrentStep = e;
                    },
                    ChangeProgressValue = e => {
                        viewModel.Progress = e;
                    },
                    ReceivedMessageFromDevice = () => {
                    },
                    GetSnapCode = async (serialNumber, deviceType) => {
                        // If _codeError is set, the stored code is skipped and a prompt is forced
                        // even though one is saved.
                        var code = _codeError ? null : _appConfigurationService.GetServiceOrInstallerCode(serialNumber, deviceType);
                        if (code == null)
                        {
                            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () => {
                                var confirmation = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                                var parameters = new PasswordDialogParams
                                {
                                    SerialNumber = serialNumber.ToString(),
                                    IsFirstTry = _isFirstTry,
                                    DialogType = _deviceTemporarilyBlocked ? PasswordDialogType.DeviceTemporarilyBlocked : PasswordDialogType.ServiceOrInstallerCode,
                                    DeviceType = deviceType
                                };
                                var result = await _navigationService.Navigate(confirmation, parameters, null, token);
                                // A null result means the dialog was dismissed. The read is then
                                // cancelled, the progress dialog closed, and null returned as the
                                // code.
                                if (result == null)
                                {
                                    viewModel.TokenSource.Cancel();
                                    await viewModel.CloseCommand();
                                }
                                else
                                {
                                    code = result.DeviceCode;
                                }
                                _isFirstTry = false;
                            });
                        }
                        else
                        {
                            // A code found in storage is written back for the same serial number
                            // and device type.
                            _appConfigurationService.SetServiceOrInstallerCode(serialNumber, deviceType, code);
                        }
                        // Both flags affect only the prompt that follows the error that set them.
                        _codeError = false;
                        _deviceTemporarilyBlocked = false;
                        return code;
                    },
                    GetOsmData = async ex => {
                        // Selects the hint shown in the OSM dialog from the exception that
                        // triggered the request. It stays empty for any other exception type.
                        string extraInfo = string.Empty;
                        if (ex is ConnectionException)
                            extraInfo = Resource.ProblemWithSerialNumber;
                        else if (ex is WrongCodeException)
                            extraInfo = Resource.InvalidAccessCode;
                        else if (ex is DeviceTemporarilyBlockedException)
                            extraInfo = Resource.DeviceIsTemporarilyBlocked;

                        OsmDataModel result = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () => {
                            var confirmation = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            var parameters = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmData,
                                IsFirstTry = _isFirstTry,
                                SerialNumber = _appConfigurationService.GetOsmSerial(),
                                DeviceCode = _appConfigurationService.GetOsmDeviceCode(),
                                OsmDeviceType = _appConfigurationService.GetOsmDeviceType()
                            };
                            confirmation.ExtraInfo = extraInfo;
                            var resultFromDialog = await _navigationService.Navigate(confirmation, parameters, null, token);
                            // Dismissing the dialog cancels the read, and the callback then
                            // returns null.
                            if (resultFromDialog == null)
                            {
                                viewModel.TokenSource.Cancel();
                            }
                            else
                            {
                                result = new OsmDataModel()
                                {
                                    DeviceCode = resultFromDialog.DeviceCode,
                                    SerialNumber = resultFromDialog.SerialNumber,
                                    Devicetype = resultFromDialog.OsmDeviceType
                                };
                            }
                            _isFirstTry = false;
                        });
                        return result;
                    },
                    GetOsmPassword = async () => {
                        string result = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () => {
                            var confirmation = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            var parameters = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmPassword,
                                IsFirstTry = _isFirstTryOsmPassword,
                                Password = _appConfigurationService.GetOsmPassword()
                            };
                            var resultFromDialog = await _navigationService.Navigate(confirmation, parameters, null, token);
                            if (resultFromDialog == null)
                            {
                                viewModel.TokenSource.Cancel();
                            }
                            else
                            {
                                result = resultFromDialog.Password;
                            }
                            _isFirstTryOsmPassword = false;
                        });
                        return result;
                    }
                }

            };
        }

        /// <summary>
        /// Resolves IConnectionService from the container. The call blocks until the read ends, and
        /// its result replaces _smartDeviceReadData.
        /// </summary>
        private void ReadSmartDevice(ProgressDialogViewModel viewModel, CancellationToken token)
        {
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            var model = GetBasicConnectionFeedbackModel(viewModel, token, null);
            _smartDeviceReadData = connectionService.ReadSmartDeviceData(model, _smartDeviceReadId, _smartDeviceAdvancedIds);
        }

        private void ReadConfiguration(ProgressDialogViewModel viewModel, CancellationToken token, string serviceCode)
        {
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            var model = GetBasicConnectionFeedbackModel(viewModel, token, serviceCode);
            var loadedDevice = connectionService.ReadConfiguration(model);
            // Stops here if the read was cancelled while the connection service ran, before any
            // context is changed.
            token.ThrowIfCancellationRequested();

            if (loadedDevice != null)
            {
                var events = _eventService.GetEvents(loadedDevice);
                var observableDevice = ObservableDeviceFactory.Create(loadedDevice, events);

                try
                {
                    // The loaded config goes through the memory map service: it is serialized,
                    // then deserialized with true, before the device becomes current.
                    var data = _memoryMapService.Serialize(loadedDevice.Config);
                    _memoryMapService.Deserialize(data, true);
                    // The device and its observable wrapper are set together. The required modules
                    // are then computed for the success check in StartReadConfigurationCommand.
                    _context.CurrentContext = loadedDevice;
                    _context.ObservableDevice = observableDevice;
                    _readDeviceRequiredModules = _deviceService.GetConfigRequiredModules(loadedDevice);

                    _configurationService.PublishNewConfiguration(new ConfigurationLoadedMessage(this, false, true, false));
                }
                catch
                {
                    throw;
                }
            }
        }

        /// <summary>
        /// Adds a monitoring channel for each of the Ethernet, GSM and Wi-Fi modules the device
        /// has, unless a channel of the matching type already exists. The GSM modem module is
        /// matched against Sms channels. Ethernet and Wi-Fi channels get priority 1 and cellular
        /// channels priority 2.
        /// </summary>
        private void AddConnectionChannelsBasingOnModules(IDevice originalDevice, IObservableDevice observableDevice)
        {
            if (originalDevice.Modules.Contains(DeviceModule.ETH_PHY) && observableDevice.MonitoringChannels.All(c => !(c.Type == ChannelType.Ethernet)))
            {
                observableDevice.MonitoringChannels.Add(new EthernetChannel() { Priority = 1 });
            }
            if (originalDevice.Modules.Contains(DeviceModule.GSM_MODEM) && observableDevice.MonitoringChannels.All(c => !(c.Type == ChannelType.Sms)))
            {
                observableDevice.MonitoringChannels.Add(new CellularNetworkChannel() { Priority = 2 });
            }
            if (originalDevice.Modules.Contains(DeviceModule.WIFI_MODEM) && observableDevice.MonitoringChannels.All(c => !(c.Type == ChannelType.Wifi)))
            {
                observableDevice.MonitoringChannels.Add(new WifiChannel() { Priority = 1 });
            }
        }

        /// <summary>
        /// Declared async void, so callers do not wait for the connection to end. Only Ethernet
        /// connections are ended, and any error while ending them is ignored.
        /// </summary>
        private async void CloseConnection()
        {
            if (_appConfigurationService.GetConnectionType() == ConnectionType.Ethernet)
            {
                var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
                try
                {
                    await Task.Run(() => {
                        connectionService.EndConnection(true);
                    });
                }
                catch { }
            }
        }
        #endregion Methods
    }
}
