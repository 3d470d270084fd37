/*
 * Edits one wireless zone input as a list of option items and writes the result into the
 * configuration of a device implementing ICpxDevice. The constructor builds the items, puts them
 * into the details, interlocking and partition groups, and attaches a change action to each.
 * Initialize then loads values from a WirelessInputObservable. After that, every edit flows
 * through those actions into the observable and, for some flags, into its wireless device.
 * UpdateContext runs after Initialize: it rebuilds the input's SNAP sections, stores each memory
 * map parameter under the zone index and adds a domain input to the device. A counter guard keeps
 * the interlocking checkbox and slider from re-entering each other while code sets their values.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Base.Models;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ReadOnlyModels.Spinses;
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Models;
using static GaltaLio.Models.TimeValue;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;
using Action = System.Action;
using Snap = GaltaLio.Domain.Snap;
using BrabeTia.MvvmApp.Extensions;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class WirelessInputViewModel : DeviceWithPartitionsViewModel, IOrderedViewModel<uint>, IOrderedViewModel,
        IGroupedModel, IInitializableViewModel<WirelessInputObservable>, ISmartRuleConnector<IInput>,
        ISearchViewModel, IContextUpdater
    {
        private GroupListItemModel _generalOptionsGroup;
        private GroupListItemModel _interlockinGroup;
        private WirelessInputObservable _input;

        private readonly TextListItemModel _name;
        private readonly ComboBoxListItemModel _zoneNumber;
        private readonly ComboBoxListItemModel _mode;
        private readonly ComboBoxListItemModel _responseType;
        private readonly CheckableListItemModel _isLocked;
        private readonly CheckableListItemModel _isInterlocking;
        private readonly SliderListItemModel _interlockingDisruptionsSlider;
        private readonly CheckableListItemModel _isInterlockingAfterTimeForExit;
        private readonly ComboBoxTimeItemModel _delay;
        private readonly CheckableListItemModel _isAlarmUsingLED;
        private readonly CheckableListItemModel _externalWiredDetector;
        private readonly CheckableListItemModel _veryFrequentAlarms;
        private readonly CheckableListItemModel _isAlarmAfterTimeForExit;
        private readonly CheckableListItemModel _isIgnoreDuringArming;
        private readonly CheckableListItemModel _isChime;
        private readonly LabelListItemModel _type;

        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Re-entrancy guard for SetInterlocking, which only does work while this is zero.
        /// Initialize and SetInterlocking raise it around code that sets the interlocking checkbox
        /// or slider, so change actions fired by those sets do nothing.
        /// </summary>
        private int _noActions;
        /// <summary>
        /// True when the loaded input had no interlocking or a disruption count of 0. The first
        /// time the user ticks interlocking, the slider then jumps to the CPX default once, instead
        /// of staying at the loaded count.
        /// </summary>
        private bool _interlockingDisruptionsInitialZero;

        /// <summary>
        /// Raised when the zone number changes, because OrderKey follows the wireless device number
        /// and the owner has to re-sort.
        /// </summary>
        public event Action Reorder;

        /// <summary>
        /// Input is null until Initialize runs, so members that read Input (Title, Partitions,
        /// OrderKey) need Initialize first. The partitions subscription uses a strong reference and
        /// keeps its token in the base token list.
        /// </summary>
        public WirelessInputViewModel(IMemoryMapService memoryMapService, GaltaLio.DataContext.IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _interlockinGroup = new GroupListItemModel { Text = Resource.Interlocking };
            _type = new LabelListItemModel { Text = Resource.Type };
            _name = new TextListItemModel(31) { Text = Resource.Name };
            _zoneNumber = new ComboBoxListItemModel { Text = Resource.ZoneNumber };
            // Both combo boxes hold the boxed enum values. The change actions test the selection
            // with "is" before casting it.
            _mode = new ComboBoxListItemModel { Text = Resource.ZoneMode, ComboBoxItems = Enum.GetValues(typeof(InputMode)).Cast<object>().ToList() };
            _responseType = new ComboBoxListItemModel { Text = Resource.ResponseTypeZone, ComboBoxItems = Enum.GetValues(typeof(InputResponseType)).Cast<object>().ToList() };
            _isLocked = new CheckableListItemModel { Text = Resource.Locked, IsVisible = false };
            _isInterlocking = new CheckableListItemModel { Text = Resource.Interlocking };
            // The slider range 1 to byte.MaxValue matches the byte cast used when the count is
            // stored.
            _interlockingDisruptionsSlider = new SliderListItemModel { Text = Resource.AfterNumberOfViolations, Min = 1, Max = byte.MaxValue };
            _isInterlockingAfterTimeForExit = new CheckableListItemModel { Text = Resource.AfterTimeForExit };
            _delay = WiredInputViewModel.NewDelay();
            _isAlarmUsingLED = new CheckableListItemModel { Text = Resource.UseLEDWhenSignalingViolation };
            _externalWiredDetector = new CheckableListItemModel { Text = Resource.ExternalWiredDetectorConnected };
            _veryFrequentAlarms = new CheckableListItemModel { Text = Resource.VeryFrequentViolationsSignalling };
            _isAlarmAfterTimeForExit = new CheckableListItemModel { Text = Resource.AlarmAfterTimeForExit };
            _isIgnoreDuringArming = new CheckableListItemModel { Text = Resource.IgnoreDuringArming };
            _isChime = new CheckableListItemModel { Text = Resource.Chime };
            Group = new ModelGroup { GroupId = (long)GroupType.DevicesWithZones, GroupTitle = Functions.EnumDescriptionToString(GroupType.DevicesWithZones) };

            InitializeGroups();
            AddActions();
            // The partitions subscription is made last, after the groups and actions exist.
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }

        #region Override

        /// <summary>
        /// Partition state lives on the observable input, so the base partition logic reads and
        /// writes the input directly.
        /// </summary>
        public override IDictionary<short, bool> Partitions => Input.Partitions;

        public override IList<ListItemPartitionModel> PartitionsInfo
        {
            get => Input.PartitionInfo;
            set => Input.PartitionInfo = value;
        }

        protected override void PartitionsChanged(PartitionsChangedMessage obj)
        {
            base.PartitionsChanged(obj);
            // After the base refresh, the partition bits are written into the current context
            // under this input's zone id.
            UpdatePartitionContext(_context.CurrentContext, Input.Id);
        }
        #endregion

        #region Properties

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public GroupListItemModel InterlockinGroup
        {
            get => _interlockinGroup;
            set => SetProperty(ref _interlockinGroup, value);
        }

        public WirelessInputObservable Input { get => _input; set => SetProperty(ref _input, value);
        }

        public override string Title => Input.DisplayNameWithNumber;

        public IInput Connector => Input;

        public ModelGroup Group { get; set; }

        #endregion

        /// <summary>
        /// The zone list is rebuilt each time the view appears, so it shows only the zones still
        /// free at that moment.
        /// </summary>
        public override void ViewAppearing()
        {
            RefreshPartitions();
            UpdateZoneNumberList();
        }

        #region IOrdedViewModel

        /// <summary>
        /// Sort key is the wireless device number, which UpdateZoneNumber sets to the zero-based
        /// zone id.
        /// </summary>
        public uint OrderKey => Input.WirelessDevice.Number;

        #endregion

        #region ISearchViewModel

        /// <summary>
        /// The three option groups and the serial number line become searchable under the input's
        /// display name.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            sender.AddGroup(_generalOptionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            sender.AddGroup(_interlockinGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            sender.AddGroup(_partitionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            sender.AddSearchElement(Resource.Details, $"{Resource.SerialNumber}: {Input.WirelessDevice.SerialNumberReadable}",
                searchedElementGroup, message.SearchText, Input.DisplayName, this);
        }

        #endregion

        #region IInitializableViewModel

        public void Initialize(WirelessInputObservable input)
        {
            // A null input is ignored, and the view model stays uninitialized.
            if (input == null) { return; }
            Input = input;
            _type.Text = input.WirelessDevice.ToString();
            _name.Value = input.Name;
            _name.Hint = input.WirelessDevice.ToString();
            // Picks the enum value equal to the input's mode; with no match the selection is null,
            // and the mode action then ignores it.
            _mode.SelectedItem = _mode.ComboBoxItems.SingleOrDefault(e => (InputMode) e == input.Mode);
            Input.ResponseType = input.ResponseType;
            // A permanently interlocked input is shown as the sentinel response type -1, which the
            // response type action treats as the locked state. Otherwise the real response type is
            // selected.
            _responseType.SelectedItem = input.IsInterlockingPermanent ? (InputResponseType) (-1) :
                _responseType.ComboBoxItems.SingleOrDefault(e => (InputResponseType) e == input.ResponseType);
            _isInterlockingAfterTimeForExit.Checked = input.IsInterlockingAfterTimeForExit;
            // A stored delay of 0 is replaced by the CPX default delay, converted from tens of
            // milliseconds to seconds, so the delay picker never starts at zero.
            var delay = input.Delay == 0
                ? Converters.TenMilisecondsToSeconds(CpxInputDelay.Default)
                : input.Delay;
            _delay.LoadValueFrom(TimeType.SEC, delay, false);
            _isAlarmAfterTimeForExit.Checked = input.IsAlarmAfterTimeForExit;
            _isIgnoreDuringArming.Checked = input.IsIgnoreDuringArming;

            // Chime and the LED option are appended only when the current context supports them.
            // UpdateContext still writes the chime flag from its checkbox either way.
            if (_context.CurrentContext.Properties.Support.Chime)
            {
                GeneralOptionsGroup.Items.Add(_isChime);
                _isChime.Checked = input.IsChime;
            }
            if (_context.CurrentContext.Properties.Support.AlarmUsingLED)
            {
                GeneralOptionsGroup.Items.Add(_isAlarmUsingLED);
                _isAlarmUsingLED.Checked = input.SignalAlarmWithLED;
            }
            GeneralOptionsGroup.Items.Add(_externalWiredDetector);
            // The external wired detector item is always added but shown only for devices
            // implementing IDetectorWithExternalWired. A stored value of -1 means none, and any
            // value of 0 or more means connected.
            _externalWiredDetector.IsVisible = Input.WirelessDevice is IDetectorWithExternalWired;
            _externalWiredDetector.Checked = input.ExternalWiredDetector >= 0;
            _veryFrequentAlarms.Checked = input.VeryFrequentAlarms;

            // Example: IsInterlocking false with 7 stored disruptions still counts as initially
            // zero, so ticking interlocking later resets the slider to the default.
            _interlockingDisruptionsInitialZero = !input.IsInterlocking || input.InterlockingDisruptions == 0;
            // The guard is raised so that setting the slider and checkbox here does not push
            // half-loaded values back into Input through SetInterlocking. SetInterlocking then
            // runs once after the guard drops.
            _noActions++;
            _interlockingDisruptionsSlider.Value = input.InterlockingDisruptions;
            _isInterlocking.Checked = input.IsInterlocking;
            Input.IsLocked = input.IsInterlockingPermanent;
            _noActions--;
            // Runs with setDefaultIfZero false, so loading never replaces the stored disruption
            // count with the default.
            SetInterlocking();
            RefreshPartitions();
        }
        #endregion

        /// <summary>
        /// The fixed detail items come first; Initialize appends the optional items after them. The
        /// disruption slider is nested under the interlocking checkbox.
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _type,
                _name,
                _zoneNumber,
                _isLocked,
                _responseType,
                _delay,
                _isAlarmAfterTimeForExit,
                _isIgnoreDuringArming,
                _veryFrequentAlarms
            };

            _isInterlocking.Items = new List<ListItemModel>
            {
                _interlockingDisruptionsSlider
            };

            InterlockinGroup.Items = new List<ListItemModel>
            {
                _isInterlocking,
                _isInterlockingAfterTimeForExit
            };

            InitializePartitions();
        }

        private void AddActions()
        {
            _name.ChangeStateAction = () => { Input.Name = _name.Value; };
            _mode.ChangeStateAction = () =>
            {
                // Skips null or foreign selections. Applying them would overwrite Input.Mode with
                // a bad cast.
                if (!(_mode.SelectedItemObservable is InputMode))
                {
                    return;
                }
                var mode = (InputMode) _mode.SelectedItem;
                Input.Mode = mode;
            };
            _responseType.ChangeStateAction = () =>
            {
                // The boxed sentinel -1 is still an InputResponseType, so it passes this test and
                // reaches the locked branch below.
                if (!(_responseType.SelectedItemObservable is InputResponseType))
                {
                    return;
                }
                var responseType = (InputResponseType) _responseType.SelectedItem;
                // The delay is shown only for Ignore, Ignore1, Alarm1 and Exit. UpdateContext
                // writes a delay of 0 whenever this item is hidden.
                _delay.IsVisible = responseType == InputResponseType.Ignore ||
                                   responseType == InputResponseType.Ignore1 ||
                                   responseType == InputResponseType.Alarm1 ||
                                   responseType == InputResponseType.Exit;
                _isIgnoreDuringArming.IsVisible = responseType != InputResponseType.Alarm &&
                                                  responseType != InputResponseType.Alarm1 &&
                                                  responseType != InputResponseType.Full &&
                                                  responseType != InputResponseType.Entry;
                _isAlarmAfterTimeForExit.IsVisible = responseType != InputResponseType.Alarm &&
                                                     responseType != InputResponseType.Alarm1;
                // Sentinel for permanent interlocking: the locked checkbox replaces the response
                // type combo and the response-dependent options are hidden. Input.ResponseType is
                // left untouched, so the last real response type is kept for unlocking.
                if ((int) responseType == -1)
                {
                    Input.IsInterlockingPermanent = true;
                    _isLocked.IsVisible = true;
                    _isLocked.Checked = true;
                    _responseType.IsVisible = false;
                    _delay.IsVisible = false;
                    _isIgnoreDuringArming.IsVisible = false;
                    _isAlarmAfterTimeForExit.IsVisible = false;
                    _isAlarmUsingLED.IsVisible = false;
                    _veryFrequentAlarms.IsVisible = false;
                    _externalWiredDetector.IsVisible = false;
                }
                else
                {
                    Input.ResponseType = responseType;
                    Input.IsInterlockingPermanent = false;
                    _responseType.IsVisible = true;
                    _isLocked.IsVisible = false;
                    // Detectors flagged as old type do not get the LED and frequent-alarm options.
                    _isAlarmUsingLED.IsVisible = !Input.IsOldTypeDetector;
                    _veryFrequentAlarms.IsVisible = !Input.IsOldTypeDetector;
                    _externalWiredDetector.IsVisible = Input.WirelessDevice is IDetectorWithExternalWired;
                }
                // IsLocked always mirrors IsInterlockingPermanent after either branch.
                Input.IsLocked = Input.IsInterlockingPermanent;
            };
            // Only the checkbox passes true, so only ticking interlocking can apply the one-time
            // default disruption count.
            _isInterlocking.ChangeStateAction = () => SetInterlocking(true);
            _interlockingDisruptionsSlider.ChangeStateAction = () => SetInterlocking();
            _isInterlockingAfterTimeForExit.ChangeStateAction = () =>
            {
                Input.IsInterlockingAfterTimeForExit = _isInterlockingAfterTimeForExit.Checked;
            };
            _isLocked.ChangeStateAction = () =>
            {
                // Unticking the lock puts the kept response type back into the combo, which leaves
                // the -1 sentinel state.
                if (!_isLocked.Checked)
                {
                    _responseType.SelectedItem = Input.ResponseType;
                }
            };
            _delay.ChangeStateAction = () =>
            {
                // The picker value is stored on Input in seconds. UpdateContext converts the value
                // to tens of milliseconds when it writes the device parameter.
                Input.Delay = (uint)_delay.SelectedValueObservableInCustomValueType.Value;
                RaisePropertyChanged(() => Input);
            };
            _isAlarmAfterTimeForExit.ChangeStateAction = () =>
            {
                Input.IsAlarmAfterTimeForExit = _isAlarmAfterTimeForExit.Checked;
            };
            _isIgnoreDuringArming.ChangeStateAction = () =>
            {
                Input.IsIgnoreDuringArming = _isIgnoreDuringArming.Checked;
            };
            _isChime.ChangeStateAction = () => { Input.IsChime = _isChime.Checked; };
            // The LED flag and the two flags below are written both to the observable input and,
            // when the wireless device supports them, to the device itself, so the two stay in
            // step.
            _isAlarmUsingLED.ChangeStateAction = () =>
            {
                Input.SignalAlarmWithLED = _isAlarmUsingLED.Checked;
                var deviceWithLED = Input.WirelessDevice as IDetectorWithLED;
                if (deviceWithLED != null)
                {
                    deviceWithLED.SignalAlarmWithLED = _isAlarmUsingLED.Checked;
                }
            };
            _veryFrequentAlarms.ChangeStateAction = () =>
            {
                Input.VeryFrequentAlarms = _veryFrequentAlarms.Checked;
                var deviceWithFrequentAlarms = Input.WirelessDevice as IDetectorWithFrequentAlarms;
                if (deviceWithFrequentAlarms != null)
                {
                    deviceWithFrequentAlarms.VeryFrequentAlarms = _veryFrequentAlarms.Checked;
                }
            };
            _externalWiredDetector.ChangeStateAction = () =>
            {
                // A connected external detector is recorded as this input's own zone id, and -1
                // when disconnected. UpdateZoneNumber keeps this id current when the zone changes.
                Input.ExternalWiredDetector = _externalWiredDetector.Checked ? Input.Id : -1;
                var deviceWithExternal = Input.WirelessDevice as IDetectorWithExternalWired;
                if (deviceWithExternal != null)
                {
                    deviceWithExternal.ExternalWiredDetector = Input.ExternalWiredDetector;
                }
            };
        }

        private void UpdateZoneNumber()
        {
            // Does nothing until the zone list is filled and an item is selected.
            if (_zoneNumber.ComboBoxItems.Count == 0 || _zoneNumber.SelectedItemObservable == null) { return; }
            // The combo shows one-based zone numbers (or NamedLine values of the same number);
            // subtracting one gives the zero-based id. Example: picking 5 sets Id and device
            // number to 4.
            short index = (short) (Convert.ToInt32(_zoneNumber.SelectedItemObservable) - 1);

            if (Input.Id != index)
            {
                Input.Id = index;
                Input.WirelessDevice.Number = (uint) index;
                _name.Hint = Input.WirelessDevice.ToString();
                Reorder?.Invoke();
                // A connected external detector follows the zone, so its stored id moves to the
                // new Id as well.
                if (_externalWiredDetector.CheckedObservable)
                {
                    Input.ExternalWiredDetector = Input.Id;
                    var deviceWithExternal = Input.WirelessDevice as IDetectorWithExternalWired;
                    if (deviceWithExternal != null)
                    {
                        deviceWithExternal.ExternalWiredDetector = Input.ExternalWiredDetector;
                    }
                }
            }
        }

        private void UpdateZoneNumberList()
        {
            // Each zone slot 0 to Zones-1 is offered when no other wireless input, wireless
            // output, wired input or smart device input line uses it, or when it is this input's
            // own id. The && terms bind before the ||. Example: 8 zones, slots 0 and 2 taken by
            // others and own id 3 gives 2, 4, 5, 6, 7, 8.
            var inputsLength = _context.ObservableDevice.Counts.Zones;
            var list = new List<object>(inputsLength);
            for (var i = 0; i < inputsLength; i++)
            {
                if (!_context.ObservableDevice.WirelessInputs.Any(el => el.Id == i)
                    && !_context.ObservableDevice.WirelessOutputs.Any(el => el.WirelessDevice.Number == (uint) i)
                    && !_context.ObservableDevice.WiredInputs.Any(el => el.Id == i)
                    && !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(el => el.LineIn == i)
                    || Input.Id == i)
                {
                    list.Add(_context.CurrentContext.Properties.Support.NamedLines ? (object) (NamedLine) (i + 1) : i + 1);
                }
            }
            // The handler is detached while the list is swapped and re-attached before the
            // selection is restored. The restored item equals Id + 1, so UpdateZoneNumber finds no
            // change.
            _zoneNumber.ChangeStateAction -= UpdateZoneNumber;
            _zoneNumber.ComboBoxItems = list;
            _zoneNumber.ChangeStateAction += UpdateZoneNumber;
            _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.FirstOrDefault(o => Convert.ToInt32(o) == Input.Id + 1);
        }

        private void SetInterlocking(bool setDefaultIfZero = false)
        {
            if (_noActions == 0)
            {
                _noActions++;
                var interlocking = _isInterlocking.Checked;
                Input.IsInterlocking = interlocking;
                // The default is applied only on the first tick after a zero start; the flag is
                // then cleared. Later untick and tick cycles keep whatever the slider holds.
                if (interlocking && setDefaultIfZero && _interlockingDisruptionsInitialZero)
                {
                    _interlockingDisruptionsInitialZero = false;
                    _interlockingDisruptionsSlider.Value = CpxInputInterlockingDisruptions.Default;
                }
                // The slider value is stored even when interlocking is off, so the count survives
                // toggling.
                Input.InterlockingDisruptions = (byte)_interlockingDisruptionsSlider.Value;
                _noActions--;
            }
        }

        public void Remove()
        {
            // Removal is requested through the messenger. The handler gets a callback that closes
            // this view.
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () =>
            {
                await CloseCommand();
            }));
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Devices not implementing ICpxDevice are left untouched.
            if (!(device is ICpxDevice cpxDevice))
                return;

            // The zone id is captured once; every memory map parameter below is read and written
            // at this index.
            short wirelessInputNumber = Input.Id;

            // Sections are cleared first, so each call rebuilds the complete section list from the
            // current state.
            Input.SnapLSections.Clear();
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.SerialNumber,
                Functions.WirelessDeviceSerialNumberToString(Input.WirelessDevice.SerialNumber, true)));
            // LineIn entry 1 carries the one-based zone, e.g. Id 4 is written as 5.
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.LineIn, 1, (Input.Id + 1)));
            if (_externalWiredDetector.CheckedObservable)
            {
                // The external wired line is added as a second LineIn entry (index 2), also
                // one-based.
                Input.SnapLSections.Add(new SectionValue(Snap.Packets.SectionType.LineIn, 2, (Input.ExternalWiredDetector + 1)));
            }
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.VeryFrequentAlarms,  Input.VeryFrequentAlarms ? 1 : 0));
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.SignalLED, Input.SignalAlarmWithLED ? 1 : 0));
            if (Input.IsInterlockingPermanent)
            {
                Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.VeryFrequentAlarms));
            }
            // The sync section is written only when the Keeloq counter has a nonzero sync value.
            if (Input.WirelessDevice.KeeloqCounter.Sync != 0)
            {
                Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.SyncNumber,
                    Input.WirelessDevice.KeeloqCounter.Sync));
            }
            var inputDelay = _memoryMapService.GetParam<CpxInputDelay>(device.Config, wirelessInputNumber);
            var delay = _delay.SelectedValueInCustomValueType.Value;
            // A hidden delay item means the response type takes no delay, so 0 is stored.
            if (!_delay.IsVisible)
            {
                delay = 0;
            }
            // Seconds from the picker are converted back to tens of milliseconds, the unit of the
            // stored CPX delay.
            inputDelay.Value = (uint)Converters.SecondsToTenMiliseconds(delay);
            _memoryMapService.SetParam(device.Config, inputDelay);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_Delay, inputDelay.Value));
            // When the zone id is also inside the wired input range, that zone's sensitivity is
            // set to 0.
            if (wirelessInputNumber < _context.ObservableDevice.Counts.WiredInputs)
            {
                var sensitivity = _memoryMapService.GetParam<CpxInputSensitivity>(device.Config, wirelessInputNumber);
                sensitivity.Value = 0;
                _memoryMapService.SetParam(device.Config, sensitivity);
            }
            // Flag order matters: these options are stored before UpdatePartitionContext reads
            // them back from the config and adds the partition bits. The InputData_Options section
            // is then rewritten with the combined value.
            var opts = _memoryMapService.GetParam<CpxInputOptions>(device.Config, wirelessInputNumber);
            opts.IsInterlockingAfterTimeForExit = _isInterlockingAfterTimeForExit.Checked;
            opts.IsAlarmAfterTimeForExit = _isAlarmAfterTimeForExit.Checked;
            opts.IsIgnoreDuringArming = _isIgnoreDuringArming.Checked;
            opts.IsChime = _isChime.Checked;
            opts.IsDisabled = false;
            _memoryMapService.SetParam(device.Config, opts);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_Options, opts.Value));
            UpdatePartitionContext(device, wirelessInputNumber);
            var mode = _memoryMapService.GetParam<CpxInputMode>(device.Config, wirelessInputNumber);
            // With no mode selected, NC is written.
            mode.Mode = (InputMode?) _mode.SelectedItemObservable ?? InputMode.NC;
            // The permanent-interlocking bit comes from the -1 sentinel in the combo. The response
            // type written below comes from Input, which never holds the sentinel.
            mode.IsInterlockingPermanent = 
                (InputResponseType)_responseType.SelectedItemObservable == (InputResponseType)(-1);
            _memoryMapService.SetParam(device.Config, mode);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_Mode, mode.Value));
            var responseType = _memoryMapService.GetParam<CpxInputResponseType>(device.Config, wirelessInputNumber);
            responseType.Value = (byte) Input.ResponseType;
            _memoryMapService.SetParam(device.Config, responseType);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_ResponseType,
                responseType.Value));
            var interlockingDisruptions =
                _memoryMapService.GetParam<CpxInputInterlockingDisruptions>(device.Config, wirelessInputNumber);

            interlockingDisruptions.Value = (byte) _interlockingDisruptionsSlider.Value;
            _memoryMapService.SetParam(device.Config, interlockingDisruptions);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_InterlockingDisruptions,
                interlockingDisruptions.Value));
            
            var name = _memoryMapService.GetParam<CpxInputName>(device.Config, wirelessInputNumber);
            name.Value = _name.Value;
            _memoryMapService.SetParam(device.Config, name);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.Name, name.Value));

            // The domain input shares this section list and is appended to the device's wireless
            // inputs, one entry per call.
            var input = InputFactory.GetWirelessInput(Input);
            input.SnapLSections = Input.SnapLSections;
            cpxDevice.WirelessInputs.Add(input);
        }

        /// <summary>
        /// Every partition index below the device's partition count gets its bit; a missing key
        /// counts as unassigned. Both the options value and the partition mask section are then
        /// refreshed.
        /// </summary>
        private void UpdatePartitionContext(IDevice device, short id)
        {
            var opts = _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                bool check = Input.Partitions.ContainsKey(i) && Input.Partitions[i];
                opts.SetPartition(i, check);
            }
            _memoryMapService.SetParam(device.Config, opts);
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.InputData_Options, opts.Value));
            Input.AddOrUpdateSection(new SectionValue(Snap.Packets.SectionType.Partitions, Functions.GetPartitionsMask(Input.Partitions)));
        }
    }
}
