using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The second half of the write dialog: its fields and one attempt at a write, which answers
    /// the panel's refusals as ReadConfigurationViewModel does and shows any other failure in the
    /// progress dialog.
    /// </summary>
    public partial class WriteConfigurationDialogViewModel
    {
        public WriteConfigurationDialogViewModel(IDataContext context, IAppConfigurationService appConfigurationService,
            IConfigurationService configurationService, ISerialPortChecker serialPortChecker, IDeviceService deviceService,
            IFirmwareService firmwareService, ISnapService snapService)
        {
            _context = context;
            _appConfigurationService = appConfigurationService;
            _appConfiguration = appConfigurationService;
            _configurationService = configurationService;
            _serialPortChecker = serialPortChecker;
            _deviceService = deviceService;
            _firmwareService = firmwareService;
            _snapService = snapService;

            _progressDialog = Mvx.IoCProvider.IoCConstruct<ProgressDialogViewModel>();
            _progressDialog.Title = Resource.WriteConfiguration;
            _progressDialog.CancelText = Resource.Cancel1;

            _serviceOrInstallerCode = new PasswordTextListItemModel(7)
            {
                Text = Resource.ServiceOrInstallerCode,
                Hint = Resource.EnterCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            _writeSettingsGroup = new HeaderListItemModel { Text = Resource.Write };
            _isUsersWritten = new CheckableListItemModel { Text = Resource.Users };
            _isDevicesWritten = new CheckableListItemModel { Text = Resource.Detectors };
            _isConfigWritten = new CheckableListItemModel { Text = Resource.System };
            _isSmartHomeWritten = new CheckableListItemModel { Text = Resource.SmartHomeConfiguration };
            _isTimeWritten = new CheckableListItemModel { Text = Resource.SystemTime };
            _warnings = new List<string>();

            InitializeGroups();
            AddActions();
        }

        private async Task<bool> TryWriteCommand(ProgressDialogViewModel viewModel, ConnectionTaskType taskType, string serviceCode = null)
        {
            try
            {
                _warnings.Clear();
                switch (taskType)
                {
                    case ConnectionTaskType.WriteSingleSmart:
                        WriteSmartDevice(viewModel, viewModel.TokenSource);
                        break;
                    case ConnectionTaskType.RunSmartDeviceScene:
                        WriteSmartScene(viewModel, viewModel.TokenSource);
                        break;
                    default:
                        WriteConfiguration(viewModel, viewModel.TokenSource, serviceCode);
                        break;
                }
                return true;
            }
            catch (ConnectionException)
            {
                // A connection error forces a fresh code; the smart writes send no service code.
                _codeError = true;
                return await TryWriteCommand(viewModel, taskType,
                    taskType == ConnectionTaskType.WriteConfig ? await AskForServiceCode() : null);
            }
            catch (WrongCodeException ex)
            {
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, _context.CurrentContext.Type, null);
                return await TryWriteCommand(viewModel, taskType);
            }
            catch (DeviceTemporarilyBlockedException ex)
            {
                _deviceTemporarilyBlocked = true;
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, _context.CurrentContext.Type, null);
                return await TryWriteCommand(viewModel, taskType);
            }
            catch (OperationCanceledException)
            {
                _caughtCancellation = true;
                throw;
            }
            catch (Exception e)
            {
                _logger.Error($"Can not write {taskType}: {e}");
                // Follow-up errors of a connection torn down by a cancel are not reported.
                if (!_caughtCancellation)
                {
                    switch (e)
                    {
                        case NoOsmException _:
                            DisplayErrorMessage(Resource.OsmConnectionError);
                            break;
                        case WrongOsmCodeException _:
                        case WrongOsmSerialException _:
                            DisplayErrorMessage(Resource.WrongOsmData);
                            break;
                        case WrongOsmPaswordException _:
                            DisplayErrorMessage(Resource.WrongOsmPassword);
                            break;
                        default:
                            DisplayErrorMessage(Resource.ProblemWithWritingConfiguration);
                            break;
                    }
                }
                return false;
            }
        }
    }
}
