/*
 * Creates a new configuration from a device's blank template, or starts a migration. The
 * constructor sorts supported devices into control panels and transmitters for selection.
 * NewConfigurationCommand deserializes the chosen device's blank file, or the default Cpx300w's
 * when none is chosen, into the data context. It then announces the new configuration and updates
 * the title. Failures become alert snackbars, plus a failure message when started from the start
 * view. MigrateCommand runs the migration dialog, closes this one on success and then shows the
 * migration's result dialog.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.ViewModels;
using GaltaLio.Exceptions;
using GaltaLio.DataContext;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.Utils;
using BrabeTia.MvvmApp.Converters;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.Device.CpxDevice;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using GaltaLio.Domain.Device.CpxDevice.Models;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class NewConfigurationViewModel : BaseDialogViewModel, IContextChecker
    {
        /// <summary>
        /// Raised only after a successful creation, before ConfigurationReRead is set and the
        /// fully-initialized message goes out.
        /// </summary>
        public event Action CreatedConfiguration;

        public override string Title => Resource.NewConfiguration;

        private IEnumerable<IDevice> _controlPanels;
        public IEnumerable<IDevice> ControlPanels
        { 
            get => _controlPanels;
            set => SetProperty(ref _controlPanels, value);
        }
        private IEnumerable<IDevice> _transmitters;
        public IEnumerable<IDevice> Transmitters
        { 
            get => _transmitters;
            set => SetProperty(ref _transmitters, value);
        }

        private readonly IDeviceService _deviceService;
        private readonly IDataContext    _context;
        private readonly IEventMonitoringService _eventService;
        private readonly IAssetsService _assetsService;
        private readonly IConfigurationService _configurationService;

        /// <summary>
        /// Used when NewConfigurationCommand receives null. Only its blank file name and Type are
        /// read; the configuration itself is deserialized fresh each time.
        /// </summary>
        private readonly IDevice DefaultDevice = new Cpx300w();

        public NewConfigurationViewModel(IDataContext context, IAssetsService assetsService, IDeviceService deviceService,
            IEventMonitoringService eventService, IConfigurationService configurationService)
        {
            _assetsService = assetsService;
            _context = context;
            _deviceService = deviceService;
            _eventService = eventService;
            _configurationService = configurationService;
            InitializeDevicesGroups();
        }

        public async void NewConfigurationCommand(IDevice selectedDevice)
        {
            // Read before any work, so both catch blocks use the start-view state from the moment
            // of the call.
            var isInstantViewMode = WindowHelper.InStartView;
            // A null selection means the default path: no success snackbar, and the dialog is not
            // closed at the end.
            var isDefaultDevice = selectedDevice == null;

            if (isDefaultDevice)
            {
                selectedDevice = DefaultDevice;
            }

            try
            {
                var blankFileName = selectedDevice.Properties.BlankFileName;
                var file = _assetsService.GetResourceTextAssets(blankFileName);
                var createdDevice = _deviceService.DeserializeDevice(selectedDevice.Type, file);
                // CurrentContext and ObservableDevice are both filled before
                // PublishNewConfiguration is called.
                _context.CurrentContext = createdDevice;
                var eventModel = _eventService.GetEvents(createdDevice);
                _context.ObservableDevice = ObservableDeviceFactory.Create(createdDevice, eventModel);

                _configurationService.PublishNewConfiguration(new ConfigurationLoadedMessage(this, true, true));

                if (!isDefaultDevice)
                {
                    var converter = new EnumDescriptionToStringConverter();
                    // Turns the device type enum into its description text, which fills the
                    // success template.
                    var type = converter.Convert(createdDevice.Type, typeof(string), null, null);

                    var message = string.Format(Resource.ConfigurationCreationSuccessTemplate, type);
                    _messenger .Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(message)));
                }

                // The title comes from the new observable device's type. It is given null as the
                // first argument and marked as saved.
                _configurationService.UpdateTitle(null, _context.ObservableDevice.Type, saved: true);

                CreatedConfiguration?.Invoke();
                _configurationService.ConfigurationReRead = true;
                _messenger .Publish(new ConfigurationFullyInitializedMessage(this));
            }
            catch (NotSupportedDeviceException e)
            {
                _logger.Error($"Device is not supported {e}");

                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.DeviceIsNotSupported)));

                // Only in the start view is a failure message published on top of the snackbar.
                if (isInstantViewMode)
                {
                    _messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }
            }
            catch (Exception e)
            {
                _logger.Error($"Can not create new configuration {e}");

                _messenger .Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.ConfigurationCreationFail)));

                if (isInstantViewMode)
                {
                    _messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }
            }

            // Runs after both success and failure, so an explicitly chosen device always closes
            // the dialog.
            if (!isDefaultDevice)
            {
                await CloseCommand();
            }
        }

        private void InitializeDevicesGroups()
        {
            var devices = _deviceService.GetAllSupportedDevices();
            // Where is deferred, so each property re-filters devices whenever it is enumerated. A
            // device implementing both interfaces appears in both lists; one implementing neither
            // appears in none.
            ControlPanels = devices.Where(e => e is ICpxDevice);
            Transmitters = devices.Where(e => e is ITransmitterDevice);
        }

        public async void MigrateCommand()
        {
            // The cast to BaseViewModel<int, bool> lets Navigate return the migration's bool
            // result.
            var migrationViewModel = (BaseViewModel<int, bool>)Mvx
                .IoCProvider
                .Resolve<IMigrationViewModel>();

            var result = await _navigationService.Navigate(migrationViewModel);

            // A false result leaves this dialog open and does nothing more.
            if (!result)
            {
                return;
            }

            var migrationBaseView = migrationViewModel as MigrationBaseViewModel;

            if(migrationBaseView == null)
            {
                return;
            }

            // This dialog closes before any result dialog is shown.
            await CloseCommand();

            var resultDialog1 = migrationBaseView.MigrationResultDialog as BaseDialogViewModel;

            if (resultDialog1 != null)
            {
                //Only informational
                await _navigationService.Navigate(resultDialog1);
            }

            // Shown through the DialogResult overload; its returned result is not used.
            var resultDialog2 = migrationBaseView.MigrationResultDialog as ConfirmationDialogViewModel;

            if (resultDialog2 != null)
            {
                await _navigationService.Navigate<DialogResult>(resultDialog2);
            }
        }
    }
}
