/*
 * A view model for one smart device, with its details, zone and output assignment, and advanced
 * parameters shown as list groups. Initialize loads a device observable and builds one slider per
 * advanced parameter, and ViewAppearing rebuilds the zone and output choices from the connected
 * device context. Edits change the observable and the sliders; SaveParameters copies them onto the
 * base device before a write or a context update. The read commands either replace the whole
 * observable or only change slider values.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Factories;
using GaltaLio.Services;
using System;
using System.Collections.Generic;
using System.Linq;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDeviceViewModel : BaseViewModel, ISearchViewModel, IContextUpdater
    {
        /// <summary>
        /// Passed as the third argument to StartReadSmartDevice for the basic read; the advanced
        /// read passes parameter ids instead.
        /// </summary>
        private const int ReadSmartDeviceBasicParams = 1;

        #region Properties

        #region Observable

        private GroupListItemModel _generalOptionsGroup;

        private GroupListItemModel _parametersGroup;

        private GroupListItemModel _statusOptionsGroup;

        private GroupListItemModel _advancedOptionsGroup;

        private SmartDeviceObservable _smartDevice;

        #endregion // Observable

        #region List Items

        private readonly ComboBoxListItemModel _zoneNumber;

        private readonly ComboBoxListItemModel _outputNumber;

        private readonly TextListItemModel _name;

        #endregion // List Items

        protected bool noActions;

        #endregion // EoD Properties

        /// <summary>
        /// Supplies ObservableDevice, whose inputs, outputs and smart devices decide which zone and
        /// output numbers are still free.
        /// </summary>
        protected readonly IDataContext _context;

        private readonly ISmartDeviceService _smartDeviceService;

        private readonly IAppConfigurationService _appConfigurationService;

        #region Observable Properties

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public GroupListItemModel ParametersGroup
        {
            get => _parametersGroup;
            set => SetProperty(ref _parametersGroup, value);
        }

        public GroupListItemModel StatusOptionsGroup
        {
            get => _statusOptionsGroup;
            set => SetProperty(ref _statusOptionsGroup, value);
        }

        public GroupListItemModel AdvancedOptionsGroup
        {
            get => _advancedOptionsGroup;
            set => SetProperty(ref _advancedOptionsGroup, value);
        }

        public SmartDeviceObservable SmartDevice
        {
            get => _smartDevice;
            set => SetProperty(ref _smartDevice, value);
        }

        /// <summary>
        /// Rebuilt from the group's items on every access, so it always reflects the current slider
        /// set.
        /// </summary>
        private IList<SliderListItemModel> AdvancedControls => AdvancedOptionsGroup.Items.OfType<SliderListItemModel>().ToList();

        /// <summary>
        /// Keeps only enabled sliders, in list order, so the values line up by position with the
        /// non-read-only parameters passed next to them in WriteDeviceAdvancedCommand. Sliders are
        /// enabled exactly when their parameter is not read-only.
        /// </summary>
        private IList<uint> AdvancedControlsWriteValues => AdvancedControls.Where(s => s.IsEnabled).Select(s => (uint)s.Value).ToList();

        public override string Title => SmartDevice.DisplayNameFull;

        public double? Infinity => double.NaN;

        /// <summary>
        /// False after Initialize and set to true only after a successful advanced read.
        /// </summary>
        public bool AdvancedParametersRead { get; private set; }

        #endregion // Observable Properties

        #region Constructors

        /// <summary>
        /// The groups are created before InitializeGroups fills them, and a default SmartDevice is
        /// set so that members that dereference it, such as Title and Search, have an object before
        /// Initialize runs.
        /// </summary>
        public SmartDeviceViewModel(IDataContext context, ISmartDeviceService smartDeviceService, IAppConfigurationService appConfigurationService)
        {
            GeneralOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            ParametersGroup = new GroupListItemModel { Text = Resource.Parameters };
            StatusOptionsGroup = new GroupListItemModel { Text = Resource.Status };
            AdvancedOptionsGroup = new GroupListItemModel { Text = Resource.AdvancedParameters };

            _zoneNumber = new ComboBoxListItemModel { Text = Resource.ZoneNumber };
            _outputNumber = new ComboBoxListItemModel { Text = Resource.Output };
            _name = new TextListItemModel(31) { Text = Resource.Name };

            _context = context;
            _smartDeviceService = smartDeviceService;
            _appConfigurationService = appConfigurationService;

            InitializeGroups();
            AddActions();

            SmartDevice = new SmartDeviceObservable();
        }

        #endregion // Constructors

        #region Methods

        private void InitializeGroups()
        {
            // The general group holds the name, zone and output items in this order. The other
            // groups start empty, and the advanced group is replaced in Initialize.
            GeneralOptionsGroup.Items = new List<ListItemModel> { _name, _zoneNumber, _outputNumber };
            ParametersGroup.Items = new List<ListItemModel>();
            StatusOptionsGroup.Items = new List<ListItemModel>();
            AdvancedOptionsGroup.Items = new List<ListItemModel>();
        }

        #region ISearchViewModel Implementation

        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            // Each call adds the general and parameters groups plus five technical entries. Each
            // label uses the device name, or DisplayName when the name is null or empty.
            SearchAssistant.AddGroup(sender, GeneralOptionsGroup, searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddGroup(sender, ParametersGroup, searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddSearchElement(sender, Resource.TechnicalInformation, $"{Resource.ProductID}: {SmartDevice.SerialNumber}", searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddSearchElement(sender, Resource.TechnicalInformation, $"{Resource.ProductTypeID}: {SmartDevice.TypeIdText}", searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddSearchElement(sender, Resource.TechnicalInformation, $"{Resource.Manufacturer}: {SmartDevice.ManufacturerText}", searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddSearchElement(sender, Resource.TechnicalInformation, $"{Resource.NodeNumber}: {SmartDevice.Node}", searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
            SearchAssistant.AddSearchElement(sender, Resource.TechnicalInformation, $"{Resource.DeviceClass}: {Functions.EnumDescriptionToString(SmartDevice.Class)}", searchedElementGroup, message.SearchText, string.IsNullOrEmpty(SmartDevice.Name) ? SmartDevice.DisplayName : SmartDevice.Name, this);
        }

        #endregion // ISearchViewModel Implementation

        private void AddActions()
        {
            // Only the observable's name changes here; the base device gets it later through
            // SaveParameters.
            _name.ChangeStateAction = () => SmartDevice.Name = _name.Value;
        }

        private SliderListItemModel SliderControlFromParameter(SmartDeviceAdvancedParameter parameter)
        {
            // ExtraData keeps the source parameter so ReadDeviceAdvancedCommand can find this
            // slider again. LargeChange is a tenth of MaxValue, for example 10 when MaxValue is
            // 100.
            var control = new SliderListItemModelTwoRows
            {
                Text = parameter.Name,
                Info = parameter.Info,
                IsEnabled = !parameter.IsReadOnly,
                Min = parameter.MinValue,
                Max = parameter.MaxValue,
                Value = parameter.Value,
                SmallChange = 1,
                LargeChange = parameter.MaxValue / 10,
                ExtraData = parameter
            };
            return control;
        }

        #region Public REST Methods

        public virtual void Initialize(SmartDeviceObservable smartDevice)
        {
            SmartDevice = smartDevice;
            // Zone and output keep their stored values, so the screen opens with the current
            // assignment selected.

            _name.Value = smartDevice.Name;
            _name.Hint = smartDevice.DisplayName;
            // Sliders take their range and default from the parameter definitions, then the loop
            // below overwrites each value with the stored value at the same index. So the base
            // device's list must be in the same order as the parameters and at least as long.
            AdvancedOptionsGroup.Items = SmartDevice.AdvancedParameters.Select(p => SliderControlFromParameter(p)).ToList<ListItemModel>();
            for (var i = 0; i < AdvancedOptionsGroup.Items.Count; i++)
            {
                (AdvancedOptionsGroup.Items[i] as SliderListItemModel).Value = SmartDevice.BaseDevice.AdvancedParameters[i];
            }

            // A fresh device counts as not yet read, and the change is raised so bindings can
            // react.
            AdvancedParametersRead = false;
            RaisePropertyChanged(() => AdvancedParametersRead);
        }

        public override void ViewAppearing()
        {
            // Rebuilt each time the view appears, so numbers freed or taken elsewhere are
            // reflected.
            UpdateZoneNumberList();
            UpdateOutputNumberList();
        }

        private void UpdateZoneNumber()
        {
            var selectedNumber = SmartDevice.BaseDevice as ISmartDeviceInput;

            if (selectedNumber == null)
                return;

            // Ignores changes while the list is empty or nothing is selected.
            if (_zoneNumber.ComboBoxItems.Count == 0 || _zoneNumber.SelectedItemObservable == null)
                return;

            // The "None" entry maps to -1. Other entries are 1-based, so entry 3 becomes LineIn 2.
            var number = (_zoneNumber.SelectedItemObservable).ToString() == Resource.None
                ? -1
                : (int)_zoneNumber.SelectedItemObservable - 1;

            if (selectedNumber.LineIn != number)
                selectedNumber.LineIn = number;
        }

        private void UpdateZoneNumberList()
        {
            var smartDevice = SmartDevice.BaseDevice;
            // Only input devices can be assigned to a zone; for others the combo box is hidden.
            if (!(smartDevice is ISmartDeviceInput smartInput))
            {
                _zoneNumber.IsVisible = false;
                return;
            }

            _zoneNumber.IsVisible = true;
            var zoneCount = _context.ObservableDevice.Counts.Zones;
            // The list always starts with "None", followed by 1-based zone numbers.
            var zoneNumber = new List<object>(zoneCount) { Resource.None };
            for (var i = 0; i < zoneCount; i++)
            {
                // Because && binds tighter than ||, a zone is listed when no wireless input,
                // wireless output, wired input or smart input uses it, or when it is this device's
                // own zone. Example: four zones, index 0 used by a wired input and this device on
                // LineIn 2 gives None, 2, 3, 4.
                if (!_context.ObservableDevice.WirelessInputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.WirelessOutputs.Any(el => el.WirelessDevice.Number == i) &&
                    !_context.ObservableDevice.WiredInputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(el => el.LineIn == i) ||
                    smartInput.LineIn == i)
                    zoneNumber.Add(i + 1);
            }

            // The handler is detached while the items are swapped and reattached afterwards. The
            // -= before += also keeps a single subscription across repeated appearances.
            _zoneNumber.ChangeStateAction -= UpdateZoneNumber;
            _zoneNumber.ComboBoxItems = zoneNumber;
            _zoneNumber.ChangeStateAction += UpdateZoneNumber;

            // Skip(1) passes over the "None" string so the int cast only sees numbers. If the
            // stored zone is not in the list, nothing is selected. A negative LineIn selects
            // "None".
            if (smartInput.LineIn >= 0)
                _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems
                .Skip(1)
                .FirstOrDefault(o => (int)o == smartInput.LineIn + 1);
            else
                _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.First();
        }

        private void UpdateOutputNumber()
        {
            var selectedNumber = SmartDevice.BaseDevice as ISmartDeviceOutput;

            if (selectedNumber == null)
                return;

            // As with zones, an empty list or no selection leaves LineOut unchanged.
            if (_outputNumber.ComboBoxItems.Count == 0 || _outputNumber.SelectedItemObservable == null)
                return;

            // "None" maps to -1, and entry n maps to LineOut n - 1.
            var number = (_outputNumber.SelectedItemObservable).ToString() == Resource.None
                ? -1
                : (int)_outputNumber.SelectedItemObservable - 1;

            if (selectedNumber.LineOut != number)
                selectedNumber.LineOut = number;
        }

        private void UpdateOutputNumberList()
        {
            var smartDevice = SmartDevice.BaseDevice;
            // Only output devices get an output number; others hide the combo box.
            if (!(smartDevice is ISmartDeviceOutput smartOutput))
            {
                _outputNumber.IsVisible = false;
                return;
            }

            _outputNumber.IsVisible = true;
            var context = _context.ObservableDevice;
            // Candidate channels cover wireless and wired outputs together. For example, 4
            // wireless plus 2 wired gives indices 0 to 5, shown as 1 to 6.
            var channelCount = context.Counts.WirelessOutputs + context.Counts.WiredOutputs;
            var outputNumber = new List<object>(channelCount) { Resource.None };
            for (var i = 0; i < channelCount; i++)
            {
                // A channel is offered when no wireless output, wired output or other smart output
                // uses it, or when it is this device's current LineOut.
                if (!_context.ObservableDevice.WirelessOutputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.WiredOutputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceOutput>().Any(el => el.LineOut == i) ||
                    smartOutput.LineOut == i)
                    outputNumber.Add(i + 1);
            }

            // Same detach and reattach around the item swap as for zones.
            _outputNumber.ChangeStateAction -= UpdateOutputNumber;
            _outputNumber.ComboBoxItems = outputNumber;
            _outputNumber.ChangeStateAction += UpdateOutputNumber;

            // The "None" entry is skipped before the int cast. A negative LineOut selects "None".
            if (smartOutput.LineOut >= 0)
                _outputNumber.SelectedItem = _outputNumber.ComboBoxItems
                .Skip(1)
                .FirstOrDefault(o => (int)o == smartOutput.LineOut + 1);
            else
                _outputNumber.SelectedItem = _outputNumber.ComboBoxItems.First();
        }

        /// <summary>
        /// Only the name field is refreshed here. Derived view models can override this to refresh
        /// their own fields after a read.
        /// </summary>
        protected virtual void UpdateViewWith(SmartDeviceObservable smartDevice)
        {
            _name.Value = smartDevice.Name;
        }

        protected virtual void SaveParameters()
        {
            SmartDevice.BaseDevice.Name = SmartDevice.Name;
            // Stores every slider value as uint, including disabled read-only ones, in slider
            // order, so the list matches the parameter order that Initialize relies on.
            SmartDevice.BaseDevice.AdvancedParameters = AdvancedOptionsGroup.Items.OfType<SliderListItemModel>().Select(s => (uint)s.Value).ToList();
        }

        /// <summary>
        /// Parameters are saved first so the write sections are built from the current edits. The
        /// success message appears only when the dialog reports success.
        /// </summary>
        public async void WriteDeviceCommand()
        {
            SaveParameters();

            var sectionValue = _smartDeviceService.GetWriteSections(SmartDevice.BaseDevice);

            var vm = Mvx.IoCProvider.IoCConstruct<WriteConfigurationDialogViewModel>();
            vm.SmartDeviceSections = sectionValue;
            if (await vm.StartWriteSmartDeviceCommand())
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.DeviceParametersWereWrittenSuccessfully)));
            }
        }

        public async void WriteDeviceAdvancedCommand()
        {
            // Advanced writes are refused over an OSM server connection. In that case an error
            // dialog is shown.
            if (CheckForOSMConnection()) return;

            // Built from the sliders directly, without SaveParameters, so the base device keeps
            // its previous stored values. A null result means there is nothing to write.
            var sectionValue = _smartDeviceService.GetWriteSectionsAdvanced(SmartDevice.BaseDevice, SmartDevice.AdvancedParameters.Where(p => !p.IsReadOnly).ToArray(), AdvancedControlsWriteValues);

            if (sectionValue == null)
                return;

            var vm = Mvx.IoCProvider.IoCConstruct<WriteConfigurationDialogViewModel>();
            vm.SmartDeviceSections = sectionValue;
            if (await vm.StartWriteSmartDeviceCommand())
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.DeviceParametersWereWrittenSuccessfully)));
            }
        }

        public async void ReadDeviceCommand()
        {
            // The basic read is addressed by serial number. An empty result, or a first section of
            // Unknown type, ends the command without changes.
            ICollection<SectionValue> packets = await Mvx.IoCProvider.IoCConstruct<ReadConfigurationViewModel>().StartReadSmartDevice((uint)SmartDevice.SerialNumber, null, ReadSmartDeviceBasicParams);

            if (!packets.Any() || packets.First().Type == SectionType.Unknown) return;

            // The success message is published before the sections are turned into a device.
            _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.DeviceParametersWereReadSuccessfully)));

            var smartDevice = _smartDeviceService.CreateSmartDeviceFromSections(packets);
            // The read device is wrapped in the observable type for its class; any other class
            // gets the plain observable. The sliders are not rebuilt here.
            switch (smartDevice.Class)
            {
                case SmartDeviceClass.Thermostat:
                    SmartDevice = new SmartDeviceThermostatObservable(smartDevice as SmartDeviceThermostat);
                    break;
                case SmartDeviceClass.Wallplug:
                    SmartDevice = new SmartDeviceWallplugObservable(smartDevice as SmartDeviceWallplug);
                    break;
                case SmartDeviceClass.Dimmer:
                    SmartDevice = new SmartDeviceDimmerObservable(smartDevice as SmartDeviceDimmer);
                    break;
                case SmartDeviceClass.DoorWindow:
                    SmartDevice = new SmartDeviceDoorWindowObservable(smartDevice as SmartDeviceDoorWindow);
                    break;
                case SmartDeviceClass.PIR:
                    SmartDevice = new SmartDevicePIRObservable(smartDevice as SmartDevicePIR);
                    break;
                default:
                    SmartDevice = new SmartDeviceObservable(smartDevice);
                    break;
            }

            UpdateViewWith(SmartDevice);
        }

        public async void ReadDeviceAdvancedCommand()
        {
            // Advanced reads share the OSM server restriction with advanced writes.
            if (CheckForOSMConnection()) return;

            // Requests every advanced parameter of this device by id.
            var ids = SmartDevice.AdvancedParameters.Select(p => p.Id).ToArray();
            var packets = await Mvx.IoCProvider.IoCConstruct<ReadConfigurationViewModel>().StartReadSmartDevice((uint)SmartDevice.SerialNumber, ids);
            if (!packets.Any() || packets.First().Type == SectionType.Unknown) return;
            // Only advanced-parameter sections are used. Each one is matched to a known parameter,
            // and then to the slider whose ExtraData is that parameter. Only that slider's value
            // changes, and sections with no match are ignored.
            foreach (var sectionValue in packets.Where(s => s.Type == SectionType.Z_WAVE_AdvancedParameter))
            {
                var readParamFromPacket = _smartDeviceService.SectionValueToAdvancedParameter(sectionValue, SmartDevice.BaseDevice);
                var matchedParamInDevice = SmartDevice.AdvancedParameters.FirstOrDefault(p => readParamFromPacket.MatchesParameterWithKnownType(p));
                if (matchedParamInDevice != null)
                {
                    var control = AdvancedControls.FirstOrDefault(c => matchedParamInDevice.Equals(c.ExtraData));
                    if (control != null)
                        control.Value = readParamFromPacket.Value;
                }
            }
            // Set only after the loop finishes, and raised so views bound to it update.
            AdvancedParametersRead = true;
            await RaisePropertyChanged(() => AdvancedParametersRead);

            _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.DeviceParametersWereReadSuccessfully)));
        }

        public void Remove()
        {
            // The message carries the device and a callback that closes this view. The handler
            // decides whether the callback runs.
            _messenger.Publish(new RemoveSmartDeviceMessage(this, SmartDevice, async () => { await CloseCommand(); }));
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // The device is saved first, then added to the device's smart devices only when that
            // device is a CPX device. Other devices only get the save.
            SaveParameters();
            if (device is ICpxDevice cpxDevice)
            {
                cpxDevice.SmartDevices.Add(SmartDevice.BaseDevice);
            }
        }
        #endregion // Public REST Methods

        #region Private Methods

        private bool CheckForOSMConnection()
        {
            // Returns true after showing the error, and callers return straight away when it does.
            if (_appConfigurationService.GetConnectionType() == ConnectionType.OsmServer)
            {
                ShowErrorDialog(Resource.SmartActionOsmServerConnectionNotSupported);
                return true;
            }
            return false;
        }

        private void ShowErrorDialog(string message, bool displayConnection = true)
        {
            // Opens an info dialog flagged as an error, titled for smart devices. The connection
            // button is shown unless the caller passes false.
            var vm = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
            vm.Title = Resource.SmartDevices;
            vm.InfoMessage = message;
            vm.IsError = true;
            vm.DisplayConnectionButton = displayConnection;
            _navigationService.Navigate(vm);
        }

        #endregion // Private Methods

        #endregion // Methods
    }
}
