/*
 * Edits one wired alarm input (a zone) in a form built from list rows and writes it back to the
 * device configuration. The constructor builds the rows, groups them and wires each row's change
 * action so that edits go straight into the observable input. Initialize then fills the rows from
 * a stored input. ViewAppearing refreshes the zone number choices and the TEOL pairing info.
 * UpdateContext rebuilds the input's sections, stores every parameter through the memory map
 * service and adds a copy of the input to the target device. The _noActions counter is shared by
 * several handlers and silences them while values are being set in code.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Snap.Packets;
using VALNOTEC.Config.Two.Core.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Sorts by zone number through OrderKey and raises Reorder when that number changes. It can be
    /// searched through its three row groups and can write itself into a device through
    /// UpdateContext.
    /// </summary>
    public class WiredInputViewModel : DeviceWithPartitionsViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<CpxWiredInputObservable>, ISmartRuleConnector<IInput>, ISearchViewModel, IContextUpdater
    {
        /// <summary>
        /// Holds the name, zone, mode, response type, delay and sensitivity rows. Initialize adds
        /// the chime row here only when the device supports chime.
        /// </summary>
        private GroupListItemModel _generalOptionsGroup;
        /// <summary>
        /// Holds the interlocking checkbox, which owns the violation-count slider as a child row,
        /// and the after-exit-time interlocking checkbox.
        /// </summary>
        private GroupListItemModel _interlockinGroup;

        private readonly TextListItemModel _name;
        private readonly ComboBoxListItemModel _zoneNumber;
        private readonly ComboBoxListItemModel _zoneNumberTEOL;
        private readonly ComboBoxListItemModel _mode;
        private readonly ComboBoxListItemModel _responseType;
        private readonly CheckableListItemModel _isLocked;

        private readonly CheckableListItemModel _isInterlocking;
        private readonly SliderListItemModel _interlockingDisruptionsSlider;
        private readonly CheckableListItemModel _isInterlockingAfterTimeForExit;

        private readonly ComboBoxTimeItemModel _delay;
        private readonly ComboBoxTimeItemModel _sensitivity;
        private readonly CheckableListItemModel _isAlarmAfterTimeForExit;
        private readonly CheckableListItemModel _isIgnoreDuringArming;
        private readonly CheckableListItemModel _isChime;

        private CpxWiredInputObservable _input;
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

        /// <summary>
        /// Telkez atverot šo lapu, šis view modelis ir jāzina info par lauku tāpat,
        /// ka iepriekš processPAN lappuse zināja par vadadām.
        /// Līdz ar to man vajag iedot meklēšanas rezultātā meklēšanu pēc gavā saraksta
        /// elementiem. Šim viewmodelim elementu būs vairāk nekā viens, tādēļ man vajag
        /// GroupListItemModel, lai izveidotu savienojumu ar vienu view modeli.
        /// </summary>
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
        /// <summary>
        /// Every InputResponseType value, sorted by numeric value. It is used when the device
        /// supports wireless devices. Being an expression-bodied property, it builds a new list on
        /// every access.
        /// </summary>
        private static List<object> ResponseTypesAll => Enum
            .GetValues(typeof(InputResponseType))
            .Cast<int>()
            .OrderBy(e => e)
            .Cast<InputResponseType>()
            .Cast<object>()
            .ToList();

        /// <summary>
        /// A fixed subset of response types, offered when the device has no wireless support. Each
        /// access returns a new list.
        /// </summary>
        private static List<object> ResponseTypesNonWireless => new List<object>
        {
            InputResponseType.Locked,
            InputResponseType.Instant,
            InputResponseType.InputResponseExitDelay,
            InputResponseType.InputResponseEntryDelay1,
            InputResponseType.InputResponseEntryDelay2,
            InputResponseType.InputResponseEntryDelay1_SilentExit,
            InputResponseType.InputResponseEntryDelay2_SilentExit,
            InputResponseType.InputResponseInstantOn,
            InputResponseType.Burglary24h,
            InputResponseType.InputResponseCold24Hour,
            InputResponseType.InputResponseWaterValve,
            InputResponseType.InputResponseTotalDuress
        };

        public CpxWiredInputObservable Input
        {
            get => _input;
            set => SetProperty(ref _input, value);
        }
        public override string Title
        {
            // The title always follows the input's numbered display name, so the setter ignores
            // assignments.
            get => Input.DisplayNameWithNumber;
            set { }
        }

        /// <summary>
        /// Exposes the edited input to smart rules as their input connector.
        /// </summary>
        public IInput Connector => Input;
        /// <summary>
        /// Zone ids start at 0, so sorting by id gives zone order; UpdateZoneNumber raises Reorder
        /// whenever this key changes.
        /// </summary>
        public uint OrderKey => (uint)Input.Id;
        public ModelGroup Group { get; set; }
        public event Action Reorder;

        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            // The same search text is matched against each of the three row groups, and each hit
            // is labelled with the input's display name.
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            SearchAssistant.AddGroup(sender, _interlockinGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
            SearchAssistant.AddGroup(sender, _partitionsGroup, searchedElementGroup, message.SearchText, Input.DisplayName, this);
        }

        public override void ViewAppearing()
        {
            // Runs every time the page shows, so the free zone numbers reflect inputs that were
            // added or removed elsewhere since the last visit.
            RefreshPartitions();

            UpdateZoneNumberList();
            // Runs after the zone list so that the TEOL row's visibility and info match the
            // current mode and paired model.
            UpdateTEOLZoneInfo();
        }

        private readonly IMemoryMapService _memoryMapService;

        public WiredInputViewModel(IMemoryMapService memoryMapService, GaltaLio.DataContext.IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _interlockinGroup = new GroupListItemModel { Text = Resource.Interlocking };
            // Sensitivity is shown in milliseconds with a custom range of 10 to 100000. Delay,
            // built by NewDelay, is in seconds from 1 to 900. UpdateContext converts both into
            // ten-millisecond device units.
            _name = new TextListItemModel(31) { Text = Resource.Name };
            _zoneNumber = new ComboBoxListItemModel { Text = Resource.ZoneNumber };
            _zoneNumberTEOL = new ComboBoxListItemModel { Text = Resource.ZoneTEOLB, IsVisible = false };
            _mode = new ComboBoxListItemModel
            {
                Text = Resource.ZoneMode,
                ComboBoxItems = new List<object> { InputMode.NC, InputMode.NO, InputMode.EOL_NC, InputMode.EOL_NO, InputMode.DEOL_NC, InputMode.DEOL_NO }
            };
            _responseType = new ComboBoxListItemModel { Text = Resource.ResponseTypeZone };
            _isLocked = new CheckableListItemModel { Text = Resource.Locked, IsVisible = false };
            _isInterlocking = new CheckableListItemModel { Text = Resource.Interlocking };
            // The slider is capped at byte.MaxValue, so the (byte) casts in SetInterlocking and
            // UpdateContext cannot overflow.
            _interlockingDisruptionsSlider = new SliderListItemModel { Text = Resource.AfterNumberOfViolations, Min = 1, Max = byte.MaxValue };
            _isInterlockingAfterTimeForExit = new CheckableListItemModel { Text = Resource.AfterTimeForExit };
            _delay = NewDelay();
            _sensitivity = new ComboBoxTimeItemModel
            {
                Text = Resource.Sensitivity,
                ComboBoxItems = TimeElementFactory.SignalTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel { Text = Resource.Sensitivity, Min = 10, Max = 100000, Sufix = Resource.UnitMilisecondSufix },
                CustomValueType = TimeValue.TimeType.MS
            };
            _isAlarmAfterTimeForExit = new CheckableListItemModel { Text = Resource.AlarmAfterTimeForExit };
            _isIgnoreDuringArming = new CheckableListItemModel { Text = Resource.IgnoreDuringArming };
            _isChime = new CheckableListItemModel { Text = Resource.Chime };

            // Order matters here: the groups must hold their rows before AddActions, and the rows
            // must exist before either call.
            Group = new ModelGroup { GroupId = (long)GroupType.DevicesWithZones, GroupTitle = Functions.EnumDescriptionToString(GroupType.DevicesWithZones) };
            InitializeGroups();
            AddActions();
            // Uses a strong reference so the handler stays subscribed for the view model's life;
            // the token is kept in _subscriptionTokens.
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }

        /// <summary>An input's delay choice, in seconds (the wired and wireless input pages).</summary>
        internal static ComboBoxTimeItemModel NewDelay() => new ComboBoxTimeItemModel
        {
            Text = Resource.Delay,
            ComboBoxItems = TimeElementFactory.DeviceDelayTimeElements.Cast<object>().ToList(),
            CustomValueSelector = new NumericListItemModel { Text = Resource.Delay, Min = 1, Max = 900, Sufix = Resource.UnitSecondSufix },
            CustomValueType = TimeValue.TimeType.SEC
        };

        public void Remove()
        {
            // Hands itself to whoever handles device removal, together with a callback that closes
            // this page once the removal is done.
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () => { await CloseCommand(); }));
        }

        private void UpdateTEOLZoneInfo()
        {
            // The B-zone row appears only in InputTransmitterTrouble mode; the info text below is
            // set in every case.
            _zoneNumberTEOL.IsVisible = Input.Mode == InputMode.InputTransmitterTrouble;

            if (ConnectedTEOLModel == null)
            {
                _zoneNumberTEOL.Info = Resource.ZoneTEOLBInactiveEmpty;
                return;
            }

            if (ConnectedTEOLModel is WiredInputViewModel teolConnectedToModel)
            {
                _zoneNumberTEOL.Info = Resource.ZoneTEOLBActiveWired;
                // An id at or above Constants.AddToTEOLInput marks this input as the B half of a
                // TEOL pair. Its mode and sensitivity are then locked to single choices.
                if (Input.Id >= Constants.AddToTEOLInput)
                {
                    // Clearing the action keeps the forced single-item mode list from publishing a
                    // mode change.
                    _mode.ChangeStateAction = null; // If this is TEOL other modes shouldn't be availabale
                    _mode.ComboBoxItems = new List<object> { InputMode.InputTransmitterTrouble };
                    // The B half takes its sensitivity from the wired partner. The value is
                    // matched against the predefined signal times, read in milliseconds as the
                    // custom type says.
                    uint coupledSensitivity = teolConnectedToModel.Input.Sensitivity;
                    TimeElement usedTimeElement = TimeElementFactory.GetTimeElement(_sensitivity.CustomValueType, coupledSensitivity);

                    // If the partner value matches no predefined element, a custom millisecond
                    // value becomes the only choice. For example, a partner value of 250 that is
                    // not one of the presets yields a single custom 250 ms entry, selected without
                    // raising the change action.
                    if (usedTimeElement == TimeElement.UNKNOWN)
                    {
                        TimeValue inputTimeValue = new TimeValue(_sensitivity.CustomValueType, coupledSensitivity)
                            .AsTimeType(_sensitivity.CustomValueType);
                        _sensitivity.CustomValue = inputTimeValue;
                        _sensitivity.ComboBoxItems = new List<object> { inputTimeValue };
                        _sensitivity.SetSelectedValueTo(inputTimeValue, false);
                    }
                    else
                    {
                        _sensitivity.ComboBoxItems = new List<object> { usedTimeElement };
                        _sensitivity.SelectedItem = _sensitivity.ComboBoxItems.First();
                    }
                }
            }
            else
            {
                _zoneNumberTEOL.Info = Resource.ZoneTEOLBInactiveWireless;
            }
        }

        /// <summary>
        /// Ja TEOL welcome ekrānā bija konektēts pie TEOL ieejas, šeit viņam būs informācija par tās saturu.
        /// </summary>
        /// <param name="teolModel">Pievienojamā TEOL ieeja.</param>
        public void UpdateConnectedTEOL(object teolModel)
        {
            // Only stores the model; the TEOL row is updated on the next UpdateTEOLZoneInfo call,
            // which ViewAppearing makes.
            ConnectedTEOLModel = teolModel;
        }

        public object ConnectedTEOLModel { get; private set; }

        public void Initialize(CpxWiredInputObservable input)
        {
            // A null input leaves the view model unfilled; Input stays at its previous value.
            if (input == null) return;

            Input = input;

            _name.Value = input.Name;
            _name.Hint = input.DisplayName;

            // Keeps the mode row's change action from publishing InputModeChangedMessage while the
            // stored mode is selected. It also makes the response-type action return early while
            // its list is replaced.
            _noActions++;
            if (_context.CurrentContext.Properties.Support.TEOL)
            {
                _mode.ComboBoxItems.Add(InputMode.InputTransmitterTrouble);
            }
            // Each mode entry is cast back to InputMode; if the stored mode is not in the list,
            // nothing is selected.
            _mode.SelectedItem = _mode.ComboBoxItems.SingleOrDefault(e => (InputMode)e == input.Mode);

            _responseType.ComboBoxItems =
                _context.CurrentContext.Properties.Support.WirelessDevice
                    ? ResponseTypesAll
                    : ResponseTypesNonWireless;
            // The guard is dropped before the response type is selected, so the response-type
            // action does run for that selection. It sets the visibility of the delay, arming and
            // lock rows to match the stored type.
            _noActions--;

            // Enum values are boxed, so SingleOrDefault returns null only when no entry matches,
            // never for a value of 0.
            if (_responseType.ComboBoxItems.SingleOrDefault(e => (InputResponseType)e == input.ResponseType) == null)
            {
                // Fall back to an available response type when the stored one is not in the list.
                input.ResponseType = InputResponseType.Instant;
            }

            Input.ResponseType = input.ResponseType;
            // A permanently interlocked input is shown as Locked whatever response type is stored.
            // Because the Locked branch does not overwrite Input.ResponseType, the previous type
            // survives for unlocking.
            _responseType.SelectedItem = input.IsInterlockingPermanent
                    ? InputResponseType.Locked
                    : _responseType.ComboBoxItems.SingleOrDefault(e => (InputResponseType)e == input.ResponseType);

            _isInterlockingAfterTimeForExit.Checked = input.IsInterlockingAfterTimeForExit;

            // A stored delay of 0 is replaced by the parameter default. That default is converted
            // from ten-millisecond units into seconds, the unit the delay row uses.
            double delay = input.Delay == 0
                ? Converters.TenMilisecondsToSeconds(CpxInputDelay.Default)
                : input.Delay;

            _delay.LoadValueFrom(delay);

            uint sensitivity = input.Sensitivity;
            _sensitivity.LoadValueFrom(sensitivity);

            _isAlarmAfterTimeForExit.Checked = input.IsAlarmAfterTimeForExit;
            _isIgnoreDuringArming.Checked = input.IsIgnoreDuringArming;
            // Chime is added to the general group only on supporting devices. On other devices the
            // row stays hidden but keeps its default, which UpdateContext still writes.
            if (_context.CurrentContext.Properties.Support.Chime)
            {
                GeneralOptionsGroup.Items.Add(_isChime);
                _isChime.Checked = input.IsChime;
            }

            // Setting the slider and checkbox here must not run SetInterlocking through their
            // actions, which would write half-loaded values back to Input.
            _noActions++;
            // The slider is flagged to receive the parameter default the first time interlocking
            // is switched on. This applies when interlocking was off or its violation count was
            // zero.
            _interlockingDisruptionsInitialZero = !input.IsInterlocking || input.InterlockingDisruptions == 0;
            _interlockingDisruptionsSlider.Value = input.InterlockingDisruptions;
            _isInterlocking.Checked = input.IsInterlocking;

            Input.IsLocked = input.IsInterlockingPermanent;

            _noActions--;

            // With the guard cleared, this writes the loaded interlocking state and count back to
            // Input exactly once.
            SetInterlocking();
            RefreshPartitions();
        }

        private void InitializeGroups()
        {
            // The row order here is the order in which the rows are listed in the group.
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name,
                _zoneNumber,
                _zoneNumberTEOL,
                _isLocked,
                _responseType,
                _mode,
                _delay,
                _sensitivity,
                _isAlarmAfterTimeForExit,
                _isIgnoreDuringArming
            };


            // Interlocking  settings
            _isInterlocking.Items = new List<ListItemModel> { _interlockingDisruptionsSlider };
            InterlockinGroup.Items = new List<ListItemModel> { _isInterlocking, _isInterlockingAfterTimeForExit };

            // Partītijas
            InitializePartitions();
        }

        private void AddActions()
        {
            // Each action below writes a single row's value straight into the observable input.
            // Only UpdateContext moves those values into device parameters.
            _name.ChangeStateAction = () =>
            {
                Input.Name = _name.Value;
            };

            _mode.ChangeStateAction = () =>
            {
                if (_mode.SelectedItem is InputMode mode)
                {
                    var oldMode = Input.Mode;
                    // Reads SelectedItemObservable although the pattern check above tested
                    // SelectedItem; both must hold an InputMode for the cast to succeed.
                    var newMode = (InputMode)_mode.SelectedItemObservable;
                    Input.Mode = newMode;
                    _zoneNumber.Text = Resource.ZoneNumber;

                    if (newMode == InputMode.InputTransmitterTrouble)
                    {
                        // The primary zone of a TEOL pair is labelled with an " A" suffix, and the
                        // B-zone row becomes visible.
                        _zoneNumber.Text += " A";
                        _zoneNumberTEOL.IsVisible = true;
                    }
                    else
                    {
                        // Leaving TEOL mode rebuilds the zone list so that every free number is
                        // offered again, and rechecks the TEOL info.
                        ViewAppearing(); // update TEOL linked info if it exists (it may disappear)
                    }

                    // Listeners hear of the change only when the user makes it, not during
                    // Initialize.
                    if (_noActions == 0)
                        _messenger.Publish(new InputModeChangedMessage(this)
                        {
                            FromMode = oldMode,
                            ToMode = newMode, InputElement = this
                        });
                }
            };


            _responseType.ChangeStateAction = () =>
            {
                if (_noActions > 0)
                {
                    return;
                }

                if (!(_responseType.SelectedItem is InputResponseType responseType))
                {
                    return;
                }

                var obj = (InputResponseType)_responseType.SelectedItemObservable;
                // The delay row is shown only for the four entry-delay types. UpdateContext writes
                // a delay of 0 whenever the row is hidden.
                _delay.IsVisible =
                       obj == InputResponseType.InputResponseEntryDelay1
                    || obj == InputResponseType.InputResponseEntryDelay1_SilentExit
                    || obj == InputResponseType.InputResponseEntryDelay2
                    || obj == InputResponseType.InputResponseEntryDelay2_SilentExit;

                _isIgnoreDuringArming.IsVisible =
                    obj != InputResponseType.Burglary24h
                    && obj != InputResponseType.InputResponseCold24Hour
                    && obj != InputResponseType.InputResponseTotalDuress
                    && obj != InputResponseType.Locked;

                _isAlarmAfterTimeForExit.IsVisible =
                    obj != InputResponseType.Burglary24h
                    && obj != InputResponseType.InputResponseCold24Hour;

                // Locked hides every row that has no effect on a permanently interlocked input and
                // shows the lock checkbox instead. Input.ResponseType is left unchanged, so the
                // earlier type can be restored.
                if (obj == InputResponseType.Locked)
                {
                    Input.IsInterlockingPermanent = true;

                    _isLocked.IsVisible = true;
                    _isLocked.Checked = true;

                    _mode.IsVisible = false;
                    _responseType.IsVisible = false;
                    _sensitivity.IsVisible = false;

                    _delay.IsVisible = false;
                    _isIgnoreDuringArming.IsVisible = false;
                    _isAlarmAfterTimeForExit.IsVisible = false;
                }
                else
                {
                    _mode.IsVisible = true;
                    _sensitivity.IsVisible = true;
                    _responseType.IsVisible = true;
                    _isLocked.IsVisible = false;
                    // Only non-Locked types are stored as ResponseType, which keeps Locked out of
                    // the stored value.
                    Input.ResponseType = obj;
                    Input.IsInterlockingPermanent = false;
                }

                // IsLocked mirrors IsInterlockingPermanent after either branch, so both flags
                // always agree once this action has run.
                Input.IsLocked = Input.IsInterlockingPermanent;
            };

            // Only the checkbox passes true, so the default count is applied when interlocking is
            // switched on, not when the slider moves.
            _isInterlocking.ChangeStateAction = () => SetInterlocking(true);
            _interlockingDisruptionsSlider.ChangeStateAction = () => SetInterlocking();

            _isInterlockingAfterTimeForExit.ChangeStateAction = () =>
            {
                Input.IsInterlockingAfterTimeForExit = _isInterlockingAfterTimeForExit.Checked;
            };

            _isLocked.ChangeStateAction = () =>
            {
                // Unchecking reselects the last stored non-Locked type. That runs the
                // response-type action, which hides this checkbox again and shows the hidden rows.
                // Checking the box does nothing.
                if (!_isLocked.Checked)
                {
                    _responseType.SelectedItem = Input.ResponseType;
                    Input.IsInterlockingPermanent = false;
                    Input.IsLocked = false;
                }
            };

            _delay.ChangeStateAction = () =>
            {
                // Stores the delay in seconds, the row's custom type. Conversion to
                // ten-millisecond units happens in UpdateContext.
                Input.Delay = (uint)_delay.SelectedValueObservableInCustomValueType.Value;
                // Raises a change for Input as a whole, so bindings on the input's properties are
                // re-read after the delay changes.
                RaisePropertyChanged(() => Input);
            };

            // Stores sensitivity in milliseconds, the row's custom type.
            _sensitivity.ChangeStateAction = () => { Input.Sensitivity = (uint)_sensitivity.SelectedValueObservableInCustomValueType.Value; };

            _isAlarmAfterTimeForExit.ChangeStateAction = () =>
            {
                Input.IsAlarmAfterTimeForExit = _isAlarmAfterTimeForExit.Checked;
            };

            _isIgnoreDuringArming.ChangeStateAction = () =>
            {
                Input.IsIgnoreDuringArming = _isIgnoreDuringArming.Checked;
            };

            _isChime.ChangeStateAction = () =>
            {
                Input.IsChime = _isChime.Checked;
            };
        }

        /// <summary>
        /// A nesting counter rather than a flag, so guarded sections can be entered more than once.
        /// Handlers act only while it is 0.
        /// </summary>
        private int _noActions = 0;
        private bool _interlockingDisruptionsInitialZero;

        private void UpdateZoneNumber()
        {
            // Does nothing while the list is empty or nothing is selected, as happens while
            // ComboBoxItems is being replaced.
            if (_zoneNumber.ComboBoxItems.Count == 0 ||
                _zoneNumber.SelectedItemObservable == null)
                return;
            // Entries are 1-based zone numbers and ids are 0-based. For example, selecting zone 3
            // gives id 2.
            short id = (short)(Convert.ToInt32(_zoneNumber.SelectedItemObservable) - 1);
            if (Input.Id != id)
            {
                Input.Id = id;
                _name.Hint = Input.DisplayName;
                // OrderKey is derived from Id, so listeners re-sort the inputs after the zone
                // number changes.
                Reorder?.Invoke();
            }
        }

        private void UpdateZoneNumberList()
        {
            bool useComment = _context.CurrentContext.Properties.Support.NamedLines;

            // A TEOL input offers no choice of zone: each row gets exactly one entry, computed
            // from the current id.
            if (Input.Mode == InputMode.InputTransmitterTrouble)
            {
                // disable property change handler.
                _zoneNumber.ChangeStateAction = null;
                // The B-zone row also gets no handler, since its single entry cannot be changed.
                _zoneNumberTEOL.ChangeStateAction = null;

                // An id below the offset is the A half: id 4 shows zone 5 and B zone 5 plus
                // AddToTEOLInput.
                if (Input.Id < Constants.AddToTEOLInput)
                {
                    object inputNumber = Input.Id + 1;
                    object TEOLInputNumber = Input.Id + Constants.AddToTEOLInput + 1;
                    if (useComment)
                    {
                        // With named lines, each number is wrapped as a NamedLine so the list can
                        // show the line's name.
                        inputNumber = (NamedLine)(Input.Id + 1);
                        TEOLInputNumber = (NamedLine)(Input.Id + Constants.AddToTEOLInput + 1);
                    }

                    _zoneNumber.ComboBoxItems = new List<object> { inputNumber };
                    _zoneNumberTEOL.ComboBoxItems = new List<object> { TEOLInputNumber };
                }
                else
                {
                    // An id at or above the offset is the B half: the A zone is found by
                    // subtracting the offset, and the B zone is the input's own number.
                    object inputNumber = Input.Id - Constants.AddToTEOLInput + 1;
                    object TEOLInputNumber = Input.Id + 1;
                    if (useComment)
                    {
                        inputNumber = (NamedLine)(Input.Id - Constants.AddToTEOLInput + 1);
                        TEOLInputNumber = (NamedLine)(Input.Id + 1);
                    }

                    _zoneNumber.ComboBoxItems = new List<object> { inputNumber };
                    _zoneNumberTEOL.ComboBoxItems = new List<object> { TEOLInputNumber };
                }

                _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.First();
                _zoneNumberTEOL.SelectedItem = _zoneNumberTEOL.ComboBoxItems.First();
                _name.Hint = Input.DisplayName;

                return;
            }

            int wiredInputCount = _context.ObservableDevice.Counts.WiredInputs;
            var items = new List<object>(wiredInputCount);
            for (int i = 0; i < wiredInputCount; i++)
            {
                // Because && binds tighter than ||, a number is offered when no wireless input,
                // wireless output, other wired input or smart device input uses that line. The
                // input's own current number is also offered even though it is taken by itself.
                if (!_context.ObservableDevice.WirelessInputs.Any(el => el.Id == i)
                    && !_context.ObservableDevice.WirelessOutputs.Any(el => el.WirelessDevice.Number == i)
                    && !_context.ObservableDevice.WiredInputs.Any(el => el.Id == i)
                    && !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(el => el.LineIn == i)
                    || Input.Id == i)
                {
                    if (useComment)
                    {
                        items.Add((NamedLine)(i + 1));
                    }
                    else
                    {
                        items.Add(i + 1);
                    }
                }
            }

            // disable property change handler.
            _zoneNumber.ChangeStateAction -= UpdateZoneNumber;
            // The handler is removed while the list is swapped, so the reset selection does not
            // change Input.Id. It is re-added so that the selection below, and later user picks,
            // go through UpdateZoneNumber.
            _zoneNumber.ComboBoxItems = items;
            _zoneNumber.ChangeStateAction += UpdateZoneNumber;

            // Selects the entry for this input's own number; because that number is always added
            // to the list, a match is expected.
            _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.FirstOrDefault(o => Convert.ToInt32(o) == Input.Id + 1);
        }

        private void SetInterlocking(bool setDefaultIfZero = false)
        {
            // Reentry is blocked, so setting the slider value below cannot run this method again
            // through the slider's action. Calls made while Initialize holds the guard do nothing.
            if (_noActions == 0)
            {
                _noActions++;
                bool isInterlocking = _isInterlocking.Checked;
                Input.IsInterlocking = isInterlocking;
                // The default count is applied only once, on the first switch-on after loading
                // with no count. Later toggles keep whatever the slider shows.
                if (isInterlocking && setDefaultIfZero && _interlockingDisruptionsInitialZero)
                {
                    _interlockingDisruptionsInitialZero = false;
                    _interlockingDisruptionsSlider.Value = CpxInputInterlockingDisruptions.Default;
                }
                Input.InterlockingDisruptions = (byte)_interlockingDisruptionsSlider.Value;
                _noActions--;
            }
        }

        protected override void PartitionsChanged(PartitionsChangedMessage message)
        {
            base.PartitionsChanged(message);
            // After the base handling, the new partition bits for this input are written into the
            // current context's configuration straight away.
            UpdatePartitionContext(_context.CurrentContext, Input.Id);
        }

        #region Context

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Every parameter below is addressed by this 0-based id, so the zone number must be
            // final before the call.
            short id = Input.Id;
            // Sections are rebuilt from scratch on each call, so no section from an earlier write
            // remains.
            Input.SnapLSections.Clear();

            // The serial is 1000 plus the id, so zone 1 (id 0) gets 1000. LineIn carries the
            // 1-based line number.
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputWired_Serial, 1000 + id));
            Input.AddOrUpdateSection(new SectionValue(SectionType.LineIn, 1, id + 1));

            if (Input.IsInterlockingPermanent)
            {
                Input.AddOrUpdateSection(new SectionValue(SectionType.VeryFrequentAlarms));
            }

            CpxInputDelay inputDelayParam = _memoryMapService.GetParam<CpxInputDelay>(device.Config, id);
            // The delay row's value is in seconds. A hidden row, meaning the response type is not
            // an entry delay, stores 0.
            double delay = _delay.SelectedValueInCustomValueType.Value;
            if (!_delay.IsVisible)
            {
                delay = 0;
            }
            inputDelayParam.Value = (uint)Converters.SecondsToTenMiliseconds(delay);
            _memoryMapService.SetParam(device.Config, inputDelayParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Delay, inputDelayParam.Value));

            CpxInputOptions inputOptionsParam = _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
            inputOptionsParam.IsInterlockingAfterTimeForExit = _isInterlockingAfterTimeForExit.Checked;
            inputOptionsParam.IsAlarmAfterTimeForExit = _isAlarmAfterTimeForExit.Checked;
            inputOptionsParam.IsIgnoreDuringArming = _isIgnoreDuringArming.Checked;
            inputOptionsParam.IsChime = _isChime.Checked;
            // Writing the input from this page always marks it as enabled in its options.
            inputOptionsParam.IsDisabled = false;
            _memoryMapService.SetParam(device.Config, inputOptionsParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Options, inputOptionsParam.Value));

            // Reads CpxInputOptions again and adds the partition bits. It must come after the
            // flags above are stored, so that its InputData_Options section includes both.
            UpdatePartitionContext(device, id);

            // Sensitivity is written only for an id within the device's wired input count; a
            // higher id gets no sensitivity parameter or section.
            if (id < device.Counts.WiredInputs)
            {
                CpxInputSensitivity inputSensitivityParam =
                    _memoryMapService.GetParam<CpxInputSensitivity>(device.Config, id);
                double sensitivity = _sensitivity.SelectedValueInCustomValueType.Value;
                // Sensitivity is converted from milliseconds to ten-millisecond units before
                // storing.
                inputSensitivityParam.Value = (uint)Converters.MilisecondsToTenMiliseconds(sensitivity);
                _memoryMapService.SetParam(device.Config, inputSensitivityParam);
                Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Sensitivity, inputSensitivityParam.Value));
            }

            CpxInputMode inputModeParam = _memoryMapService.GetParam<CpxInputMode>(device.Config, id);
            inputModeParam.Mode = (InputMode)_mode.SelectedItemObservable;
            // Permanent interlocking is taken from the response-type row's current selection, not
            // from the flag on Input.
            inputModeParam.IsInterlockingPermanent = (InputResponseType)_responseType.SelectedItemObservable ==
                                                     InputResponseType.Locked;
            _memoryMapService.SetParam(device.Config, inputModeParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Mode, inputModeParam.Value));


            CpxInputResponseType inputResponseTypeParam =
                _memoryMapService.GetParam<CpxInputResponseType>(device.Config, id);
            // Input.ResponseType never holds Locked once the user has picked a type, so the stored
            // type stays the last real one.
            inputResponseTypeParam.Value = (byte)Input.ResponseType;
            _memoryMapService.SetParam(device.Config, inputResponseTypeParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_ResponseType, inputResponseTypeParam.Value));
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Delay, inputDelayParam.Value));


            CpxInputInterlockingDisruptions cpxInputInterlockingDisruptionsParam =
                _memoryMapService.GetParam<CpxInputInterlockingDisruptions>(device.Config, id);
            cpxInputInterlockingDisruptionsParam.Value = (byte)_interlockingDisruptionsSlider.Value;
            _memoryMapService.SetParam(device.Config, cpxInputInterlockingDisruptionsParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_InterlockingDisruptions, cpxInputInterlockingDisruptionsParam.Value));

            CpxInputName inputNameParam =
                _memoryMapService.GetParam<CpxInputName>(device.Config, id);
            inputNameParam.Value = _name.Value;
            _memoryMapService.SetParam(device.Config, inputNameParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.Name, inputNameParam.Value));


            // A new wired input is built from the edited one and given its section collection,
            // then added to the target device's wired inputs.
            var modifiedInput = InputFactory.GetCpxWiredInput(Input);
            modifiedInput.SnapLSections = Input.SnapLSections;
            device.WiredInputs.Add(modifiedInput);
        }

        private void UpdatePartitionContext(IDevice device, short id)
        {

            CpxInputOptions inputPartitionsParam =
                _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
            // Each partition index up to the device's count is set or cleared. An index missing
            // from Input.Partitions counts as not set.
            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                bool isSet = Input.Partitions.ContainsKey(i) && Input.Partitions[i];
                inputPartitionsParam.SetPartition(i, isSet);
            }
            _memoryMapService.SetParam(device.Config, inputPartitionsParam);
            Input.AddOrUpdateSection(new SectionValue(SectionType.InputData_Options, inputPartitionsParam.Value));
            // Besides the options word, the whole partition set is also recorded as a single mask
            // section.
            Input.AddOrUpdateSection(new SectionValue(SectionType.Partitions, Functions.GetPartitionsMask(Input.Partitions)));
        }
        #endregion
    }
}
