/*
 * Backs the settings page for one wired output. It loads a CpxWiredOutputObservable into list-item
 * models, keeps the observable in step as the user edits, and writes the result into the device
 * configuration through IMemoryMapService and into the output's snap sections. Initialize loads
 * values with the _noActions counter raised, so any RefreshOutputParams call made meanwhile
 * returns at once; the type and reaction-time change actions later recompute bistable state,
 * duration and visibility. ViewAppearing rebuilds the output number list from the numbers still
 * free on the device. UpdateContext pushes every setting into parameters and adds a converted copy
 * of the output to the device.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.Interfaces;
using GaltaLio.Messages;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using VALNOTEC.Config.Two.Core.Models.SnapReader;
using VALNOTEC.Config.Two.Core.ViewModels.Sections.SectionViewModels.SmartRules;
using GaltaLio.Domain.SmartDevices;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Page model for one wired output. It orders by the output's zero-based Id, sits in the
    /// WiredOutput group, and hands the observable to smart rules as the connector.
    /// </summary>
    public class WiredOutputViewModel : DeviceWithPartitionsViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<CpxWiredOutputObservable>, ISmartRuleConnector<IOutput>, ISearchViewModel, IContextUpdater
    {
        private GroupListItemModel _generalOptionsGroup;
        private GroupListItemModel _emergencyButtonsGroup;
        private bool _emergencyButtonsGroupIsVisible;
        private CpxWiredOutputObservable _output;

        private readonly TextListItemModel _name;
        private readonly ComboBoxListItemModel _outputNumber;
        private readonly ComboBoxListItemModel _type;
        private readonly ComboBoxTimeItemModel _remoteReactionTime;
        private readonly ComboBoxTimeItemModel _reactionTime;

        private readonly CheckableWithIconListItemModel _isEmergencyButtonFire;
        private readonly CheckableWithIconListItemModel _isEmergencyButtonHelp;
        private readonly CheckableWithIconListItemModel _isEmergencyButtonPanic;
        private readonly CheckableWithIconListItemModel _isEmergencyButtonSilentAlarm;

        private readonly IMemoryMapService _memoryMapService;
        /// <summary>
        /// Nesting counter. While it is above zero, RefreshOutputParams does nothing. Initialize,
        /// UpdateOutputDurationList and RefreshOutputParams raise it before changing combo boxes
        /// and lower it afterwards, so their own changes do not write back into Output halfway
        /// through.
        /// </summary>
        private int _noActions;

        /// <summary>
        /// Builds the item models, fills the groups, attaches the change actions and subscribes to
        /// partition changes. The subscription token is kept in _subscriptionTokens. Output stays
        /// null until Initialize, so nothing here reads it.
        /// </summary>
        public WiredOutputViewModel(IMemoryMapService memoryMapService, GaltaLio.DataContext.IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _emergencyButtonsGroup = new GroupListItemModel { Text = Resource.EmergencyButtons };
            _name = new TextListItemModel(31) { Text = Resource.Name };
            _outputNumber = new ComboBoxListItemModel { Text = Resource.OutputNumber };
            _type = NewType();
            // The items are set later by GetDurationItems. A custom value runs from 1 to 86400
            // seconds, that is up to one day.
            _reactionTime = new ComboBoxTimeItemModel
            {
                Text = Resource.OutputReactionTime,
                CustomValueSelector = new NumericListItemModel { Text = Resource.OutputReactionTime, Min = 1, Max = 86400, Sufix = Resource.UnitSecondSufix },
                CustomValueType = TimeValue.TimeType.SEC
            };
            // Unlike _reactionTime, the remote list is fixed here: INACTIVE followed by the
            // factory's device delay elements.
            _remoteReactionTime = new ComboBoxTimeItemModel
            {
                Text = Resource.OutputReactionTime,
                ComboBoxItems = new List<object> { TimeElement.INACTIVE }.Concat(TimeElementFactory.DeviceDelayTimeElements.Cast<object>()).ToList(),
                CustomValueSelector = new NumericListItemModel { Text = Resource.OutputReactionTime, Min = 1, Max = 86400, Sufix = Resource.UnitSecondSufix },
                CustomValueType = TimeValue.TimeType.SEC
            };
            _isEmergencyButtonFire = new CheckableWithIconListItemModel { Text = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE };
            _isEmergencyButtonHelp = new CheckableWithIconListItemModel { Text = Resource.MonitorEventEvent_KEYPAD_ALARM_HELP };
            _isEmergencyButtonPanic = new CheckableWithIconListItemModel { Text = Resource.EmergencyButton };
            _isEmergencyButtonSilentAlarm = new CheckableWithIconListItemModel { Text = Resource.MonitorEventEvent_KEYPAD_ALARM_SILENT };

            Group = new ModelGroup { GroupId = (long)GroupType.WiredOutput, GroupTitle = Functions.EnumDescriptionToString(GroupType.WiredOutput) };
            InitializeGroups();
            AddActions();
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }

        /// <summary>An output's type choice, the types up to Remote (the wired and wireless output pages).</summary>
        internal static ComboBoxListItemModel NewType() => new ComboBoxListItemModel
        {
            Text = Resource.Type,
            ComboBoxItems = Enum.GetValues(typeof(OutputType)).Cast<OutputType>().Where(t => t <= OutputType.Remote).Cast<object>().ToList()
        };

        /// <summary>
        /// Read straight from the observable, so Initialize must have set Output before any
        /// partition code runs.
        /// </summary>
        public override IDictionary<short, bool> Partitions => Output.Partitions;

        public override IList<ListItemPartitionModel> PartitionsInfo
        {
            get => Output.PartitionInfo;
            set => Output.PartitionInfo = value;
        }

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public GroupListItemModel EmergencyButtonsGroup
        {
            get => _emergencyButtonsGroup;
            set => SetProperty(ref _emergencyButtonsGroup, value);
        }

        public bool EmergencyButtonsGroupIsVisible
        {
            get => _emergencyButtonsGroupIsVisible;
            set => SetProperty(ref _emergencyButtonsGroupIsVisible, value);
        }

        public CpxWiredOutputObservable Output
        {
            get => _output;
            set => SetProperty(ref _output, value);
        }

        /// <summary>
        /// Zero-based id; UpdateOutputNumber raises Reorder whenever it changes.
        /// </summary>
        public uint OrderKey => Output.Id;

        public ModelGroup Group { get; set; }

        /// <summary>
        /// The first entry, ALWAYS_NO, is a slot that UpdateOutputDurationList replaces with the
        /// ALWAYS element of the current type. MEMORY is appended only when the device supports
        /// alarm memory and the selected type is one of the two go-to-alarm types.
        /// </summary>
        private IList<object> GetDurationItems()
        {
            var result = new List<object>
            {
                TimeElement.ALWAYS_NO,
                TimeElement.INACTIVE,
                TimeElement.SEC_1,
                TimeElement.SEC_5,
                TimeElement.SEC_10,
                TimeElement.SEC_20,
                TimeElement.MIN_1,
                TimeElement.MIN_5,
                TimeElement.MIN_10,
                TimeElement.MIN_20,
                TimeElement.MIN_30,
                TimeElement.MIN_45,
                TimeElement.HOUR_1,
                TimeElement.MIN_5,
                TimeElement.SEC_30,
                TimeElement.MS_500,
                TimeElement.CUSTOM
            };

            if (Support.AlarmMemory && _type.SelectedItem is OutputType type)
            {
                if (type == OutputType.GoToAlarmOnCentralStation || type == OutputType.GoToAlarmOnEmergency)
                {
                    result.Add(TimeElement.MEMORY);
                }
            }

            return result;
        }

        public DeviceSupportedProperties Support { get; set; }

        /// <summary>
        /// The setter ignores its value; the title always comes from Output.DisplayNameWithNumber.
        /// </summary>
        public override string Title { get => Output.DisplayNameWithNumber; set { } }

        public IOutput Connector => Output;

        private bool IsRemote => (OutputType)_type.SelectedItemObservable == OutputType.Remote;

        /// <summary>
        /// A negative type value counts as unused, the same as OutputType.Unused.
        /// </summary>
        private bool IsUnused => (int)_type.SelectedItemObservable < 0 || (OutputType)_type.SelectedItemObservable == OutputType.Unused;

        public event Action Reorder;

        /// <summary>
        /// After base handling, rewrites this output's partition mask parameter and sections. Only
        /// remote outputs also rebuild the partition list.
        /// </summary>
        protected override void PartitionsChanged(PartitionsChangedMessage obj)
        {
            base.PartitionsChanged(obj);
            UpdatePartitionContext(_context.CurrentContext, Output.Id);
            if (IsRemote)
            {
                RefreshPartitions();
            }
        }

        /// <summary>
        /// Offers the general options and partitions groups as search hits, labelled with the
        /// output's display name.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
            SearchAssistant.AddGroup(sender, _partitionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
        }

        /// <summary>
        /// A null output is ignored. Values are loaded with _noActions raised, so setting the
        /// combos does not write back into Output. After the counter drops, partitions are
        /// refreshed and RefreshOutputParams runs once to sync bistable state, duration and item
        /// visibility.
        /// </summary>
        public void Initialize(CpxWiredOutputObservable output)
        {
            if (output == null)
            {
                return;
            }

            Support = _context.CurrentContext.Properties.Support;

            Output = output;
            _name.Value = output.Name;
            _name.Hint = output.DisplayName;
            _noActions++;

            _reactionTime.ComboBoxItems = GetDurationItems();
            // Matches the enum value; a type above Remote is not in the list, so the selection
            // becomes null.
            _type.SelectedItem = _type.ComboBoxItems.SingleOrDefault(e => (OutputType)e == output.Type);

            if (Support.NewWirelessKeypad)
            {
                // Places the silent alarm box just before panic, giving the order fire, help,
                // silent alarm, panic.
                var index = EmergencyButtonsGroup.Items.IndexOf(_isEmergencyButtonPanic);
                EmergencyButtonsGroup.Items.Insert(index, _isEmergencyButtonSilentAlarm);
            }

            LoadOutputDurationWith(output.Duration);

            InitializeEmergencyButtons(output);

            _noActions--;
            RefreshPartitions();

            RefreshOutputParams();
        }

        private void CheckIfDoesntContainZoneNumber()
        {
            if (_context.CurrentContext.Properties.Support.WirelessSirenWithoutZones)
            {
                Group.GroupId = 3;
                Group.GroupTitle = Functions.EnumDescriptionToString(GroupType.Output);
            }
        }

        /// <summary>
        /// Copies the checkbox states and icons. With the new wireless keypad, the panic box takes
        /// the "PanicLoud" icon and the silent alarm box takes "Panic"; otherwise panic keeps
        /// "Panic".
        /// </summary>
        private void InitializeEmergencyButtons(CpxWiredOutputObservable output)
        {
            _isEmergencyButtonFire.Checked = output.IsEmergencyButtonFire;
            _isEmergencyButtonFire.IconResourceName = output.EmergencyIconResource(Support, "Fire");

            _isEmergencyButtonHelp.Checked = output.IsEmergencyButtonHelp;
            _isEmergencyButtonHelp.IconResourceName = output.EmergencyIconResource(Support, "Help");

            _isEmergencyButtonPanic.Checked = output.IsEmergencyButtonPanic;

            if (Support.NewWirelessKeypad)
            {
                _isEmergencyButtonPanic.IconResourceName = output.EmergencyIconResource(Support, "PanicLoud");

                _isEmergencyButtonSilentAlarm.Checked = output.IsEmergencyButtonSilentAlarm;
                _isEmergencyButtonSilentAlarm.IconResourceName = output.EmergencyIconResource(Support, "Panic");
            }
            else
            {
                _isEmergencyButtonPanic.IconResourceName = output.EmergencyIconResource(Support, "Panic");
            }
        }

        /// <summary>
        /// Partitions and the number list are rebuilt every time the page shows. The duration list
        /// is filled only if it is still empty, then its first slot is matched to the current type.
        /// </summary>
        public override void ViewAppearing()
        {
            RefreshPartitions();
            UpdateOutputNumberList();
            if (_reactionTime.ComboBoxItems.Count == 0)
            {
                _reactionTime.ComboBoxItems = GetDurationItems();
            }

            UpdateOutputDurationList();
        }

        /// <summary>
        /// The duration is in seconds. A bistable output selects the ALWAYS element of its type and
        /// leaves the remote combo unchanged. Otherwise both combos load the value; for example, 30
        /// loads 30 seconds into each. A zero duration first selects INACTIVE in both before they
        /// load 0.
        /// </summary>
        private void LoadOutputDurationWith(uint duration)
        {
            if (duration == 0 && !Output.IsBistable)
            {
                _reactionTime.SelectedItem = TimeElement.INACTIVE;
                _remoteReactionTime.SelectedItem = TimeElement.INACTIVE;
            }

            if (Output.IsBistable)
            {
                _reactionTime.SelectedItem = GetAlwaysElementValue();
            }
            else
            {
                _reactionTime.LoadValueFrom(TimeValue.TimeType.SEC, duration, false);
                _remoteReactionTime.LoadValueFrom(TimeValue.TimeType.SEC, duration, false);
            }
        }

        /// <summary>
        /// Acts only when the first item differs from the ALWAYS element for the current type.
        /// Example: switching to GoToDuress while the first item is ALWAYS_NO puts ALWAYS_DURESS in
        /// slot 0. If an ALWAYS item was selected, the selection moves to the new first item;
        /// otherwise the previous selection is restored. A custom value that was set is written
        /// back instead.
        /// </summary>
        private void UpdateOutputDurationList()
        {
            // Detects an ALWAYS item by the enum name prefix, the same test RefreshOutputParams
            // uses.
            var alwaysItemIsSelected = Enum.GetName(typeof(TimeElement), (TimeElement)_reactionTime.SelectedItem).StartsWith("ALWAYS");
            var currentCustomValue = _reactionTime.CustomValue;
            var customValueWasSet = _reactionTime.CustomValue != null;
            var currentSelection = _reactionTime.SelectedItem;
            var alwaysElementForCurrentOutputType = GetAlwaysElementValue();
            var firstElement = (TimeElement)_reactionTime.ComboBoxItems.First();

            _noActions++;
            if (firstElement != alwaysElementForCurrentOutputType)
            {
                var timeComboItems = _reactionTime.ComboBoxItems.ToArray();
                timeComboItems[0] = GetAlwaysElementValue();

                // Both the live list and the array copy get the new first element. The list is
                // then cleared and the selection nulled before the copy is assigned as the new
                // item list.
                _reactionTime.ComboBoxItems[0] = GetAlwaysElementValue();
                _reactionTime.ComboBoxItems = _reactionTime.ComboBoxItems;
                _reactionTime.ComboBoxItems = new List<object>();
                _reactionTime.SelectedItem = null;
                _reactionTime.ComboBoxItems = timeComboItems;

                if (!customValueWasSet)
                {
                    _reactionTime.SelectedItem = alwaysItemIsSelected ? _reactionTime.ComboBoxItems.First() : currentSelection;
                }
                else
                {
                    _reactionTime.CustomValue = currentCustomValue;
                }
            }
            _noActions--;
        }

        /// <summary>
        /// Maps the selected output type to its ALWAYS duration element. No selection, or a type
        /// without its own element, gives ALWAYS_NO.
        /// </summary>
        private TimeElement GetAlwaysElementValue()
        {
            if (!(_type.SelectedItem is OutputType type))
            {
                return TimeElement.ALWAYS_NO;
            }

            switch (type)
            {
                case OutputType.GoToAlarmOnCentralStation:
                    return TimeElement.ALWAYS_Alarm;
                case OutputType.MenuSelect:
                    return TimeElement.ALWAYS_MENU;
                case OutputType.HomeScreen:
                    return TimeElement.ALWAYS_HOME;
                case OutputType.GoToDuress:
                    return TimeElement.ALWAYS_DURESS;
                case OutputType.AlarmSilence:
                    return TimeElement.ALWAYS_ALARM_SILENCE;
                case OutputType.GoToAlarmOnEmergency:
                    return TimeElement.ALWAYS_EMERGENCY;
                case OutputType.Unused:
                default:
                    return TimeElement.ALWAYS_NO;
            }
        }

        /// <summary>
        /// The list order is the display order. The silent alarm box is inserted later, by
        /// Initialize, only for the new keypad.
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name,
                _outputNumber,
                _type,
                _reactionTime,
                _remoteReactionTime
            };

            EmergencyButtonsGroup.Items = new List<ListItemModel>
            {
                _isEmergencyButtonFire,
                _isEmergencyButtonHelp,
                _isEmergencyButtonPanic
            };

            InitializePartitions();
        }

        /// <summary>
        /// Attaches the change actions. Name edits go straight to Output.Name, while type and
        /// reaction time changes recalculate the derived settings.
        /// </summary>
        private void AddActions()
        {
            _name.ChangeStateAction = () => { Output.Name = _name.Value; };
            // Ignores any selection that is not an OutputType. The partitions group shows only for
            // used, non-remote types, and the emergency group only for used types on devices that
            // support emergency buttons.
            _type.ChangeStateAction = () =>
            {
                if (!(_type.SelectedItemObservable is OutputType outputType))
                {
                    return;
                }

                PartitionGroupIsVisible = !IsUnused && !IsRemote;
                EmergencyButtonsGroupIsVisible = Support.EmergencyButtons && !IsUnused;

                var beforeType = Output.Type;
                Output.Type = (OutputType)_type.SelectedItem;
                // Only when entering Unused or Remote from another type: partitions are rewritten,
                // the stored duration parameter is set to 0, the remote combo goes to INACTIVE and
                // the reaction combo to ALWAYS_NO. The output becomes bistable unless it is
                // remote. Example: GoToDuress to Remote gives IsBistable false and duration 0.
                if ((beforeType != OutputType.Unused && IsUnused) ||
                    (beforeType != OutputType.Remote && IsRemote))
                {
                    var device = _context.CurrentContext;
                    UpdatePartitionContext(device, Output.Id);
                    var outputDurationParam =
                        _memoryMapService.GetParam<CpxOutputDuration>(device.Config, Output.Id);
                    outputDurationParam.Value = 0;
                    _memoryMapService.SetParam(device.Config, outputDurationParam);
                    _remoteReactionTime.SetSelectedValueTo(TimeElement.INACTIVE);
                    _reactionTime.SetSelectedValueTo(TimeElement.ALWAYS_NO);
                    Output.IsBistable = !IsRemote;
                }

                RefreshOutputParams();
                UpdateOutputDurationList();
            };
            _reactionTime.ChangeStateAction = RefreshOutputParams;
        }

        /// <summary>
        /// The combo shows one-based numbers, so selecting 4 sets Id 3. Hint and Reorder are
        /// updated only when the id really changes. Returns when the list is empty or nothing is
        /// selected.
        /// </summary>
        private void UpdateOutputNumber()
        {
            if (_outputNumber.ComboBoxItems.Count == 0 || _outputNumber.SelectedItemObservable == null)
            {
                return;
            }

            var id = (short)((int)_outputNumber.SelectedItemObservable - 1);
            if (Output.Id != id)
            {
                Output.Id = (ushort)id;
                _name.Hint = Output.DisplayName;
                Reorder?.Invoke();
            }
        }

        /// <summary>
        /// Offers number i+1 for each zero-based i below the device's wired output count, when no
        /// wired output has Id i and no smart device output uses LineOut i, or when i is this
        /// output's own Id. Example: count 4, this output Id 0, another output Id 1, a smart device
        /// on LineOut 2, gives {1, 4}.
        /// </summary>
        private void UpdateOutputNumberList()
        {
            var count = _context.ObservableDevice.Counts.WiredOutputs;

            var newOutputNumbers = new List<object>(count);
            for (var i = 0; i < count; i++)
            {
                if (!_context.ObservableDevice.WiredOutputs.Any(el => el.Id == i) &&
                    !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceOutput>().Any(el => el.LineOut == i) ||
                    Output.Id == i)
                {
                    newOutputNumbers.Add(i + 1);
                }
            }

            // The handler is detached while the list is replaced, so the swap does not run
            // UpdateOutputNumber. It is attached again before this output's own number is
            // selected.
            _outputNumber.ChangeStateAction -= UpdateOutputNumber;
            _outputNumber.ComboBoxItems = newOutputNumbers;
            _outputNumber.ChangeStateAction += UpdateOutputNumber;
            _outputNumber.SelectedItem = _outputNumber.ComboBoxItems.FirstOrDefault(o => (int)o == (Output.Id + 1));
        }

        /// <summary>
        /// Skipped while _noActions is above zero. For non-remote outputs, bistable means an ALWAYS
        /// item is selected. The reaction combo is hidden for unused, remote and ArmDevice types.
        /// Duration is taken in seconds from whichever combo applies to the type.
        /// </summary>
        private void RefreshOutputParams()
        {
            if (_noActions != 0)
            {
                return;
            }

            _noActions++;
            if (!IsRemote)
            {
                var alwaysItemIsSelected = Enum.GetName(typeof(TimeElement), (TimeElement)_reactionTime.SelectedItem).StartsWith("ALWAYS");

                Output.IsBistable = alwaysItemIsSelected;
            }

            var type = (OutputType)_type.SelectedItemObservable;
            _reactionTime.IsVisible = !IsUnused && !IsRemote && type != OutputType.ArmDevice;
            _remoteReactionTime.IsVisible = IsRemote;

            Output.Duration = IsRemote ? (uint)_remoteReactionTime.SelectedValueObservableInCustomValueType.Value : (uint)_reactionTime.SelectedValueObservableInCustomValueType.Value;
            UpdateOutputDurationList();
            _noActions--;

            // Help, panic and silent alarm are hidden for bistable outputs; fire stays visible.
            _isEmergencyButtonHelp.IsVisible = !Output.IsBistable;
            _isEmergencyButtonPanic.IsVisible = !Output.IsBistable;
            if (Support.NewWirelessKeypad) { _isEmergencyButtonSilentAlarm.IsVisible = !Output.IsBistable; }
        }

        /// <summary>
        /// Asks for removal through the messenger, naming this page as both sender and subject. The
        /// callback closes the page.
        /// </summary>
        public void Remove()
        {
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () =>
            {
                await CloseCommand();
            }));
        }

        /// <summary>
        /// Clears the snap sections and rebuilds them in order: serial, line out, options,
        /// partitions, name, duration, type and emergency buttons. Each value is written to its
        /// memory map parameter first. Finally OutputFactory builds a copy that shares this section
        /// list, and the copy is added to device.WiredOutputs.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var id         = Output.Id;

            Output.SnapLSections.Clear();
            // Example: Id 3 gives a serial section of 2003 and a one-based LineOut value of 4.
            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputWired_Serial, 2000 + id));
            Output.AddOrUpdateSection(new SectionValue(SectionType.LineOut, 1, id+1));

            var outputOptions = _memoryMapService.GetParam<CpxOutputOptions>(device.Config, id);

            outputOptions.IsDisabled = false;
            _memoryMapService.SetParam(device.Config, outputOptions);
            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Options, outputOptions.Value));

            UpdatePartitionContext(device, id);

            var outputName = _memoryMapService.GetParam<CpxOutputName>(device.Config, id);
            outputName.Value = _name.Value;
            _memoryMapService.SetParam(device.Config, outputName);
            Output.AddOrUpdateSection(new SectionValue(SectionType.NameOutputWired, outputName.Value));

            var outputDurationParam = _memoryMapService.GetParam<CpxOutputDuration>(device.Config, id);
            // Seconds from the combo that fits the type. An unused output is forced to duration 0,
            // bistable, with ALWAYS_NO selected.
            var durationValue =IsRemote ? _remoteReactionTime.SelectedValueInCustomValueType.Value : _reactionTime.SelectedValueInCustomValueType.Value;
            if (IsUnused)
            {
                _reactionTime.SetSelectedValueTo(TimeElement.ALWAYS_NO);
                Output.IsBistable = true;
                durationValue = 0;
            }

            // Converted with SecondsToTenMiliseconds before it is stored in the parameter and the
            // section.
            outputDurationParam.Value = (uint)durationValue.SecondsToTenMiliseconds();
            _memoryMapService.SetParam(device.Config, outputDurationParam);
            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Duration, outputDurationParam.Value));

            var outputType = _memoryMapService.GetParam<CpxOutputType>(device.Config, id);
            // A negative type value is stored as 0.
            outputType.Value = (byte)((int)_type.SelectedItemObservable < 0 ? 0 : (int)_type.SelectedItemObservable);
            _memoryMapService.SetParam(device.Config, outputType);
            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Type, outputType.Value));

            if (Support.EmergencyButtons)
            {
                // Without the SilentAlarm box the packet value starts with SilentAlarm set, as for
                // wireless outputs; with the box it starts empty. The checked buttons are added to it.
                var emergencyButtonMemoryMapService = new OutputEmergency { Value = Support.NewWirelessKeypad ? 0 : OutputEmergency.EventButton.Silent };

                // Each button follows the same pattern: enable the parameter, set this output's
                // bit, store it, copy the state into Output, and add the button to the packet
                // value when checked.
                EmergencyButtonParam emergencyParam = _memoryMapService.GetParam<CpxEmergencyButtonFire>(device.Config);
                emergencyParam.IsEnabled = true;
                emergencyParam.SetButton(id, _isEmergencyButtonFire.Checked);
                _memoryMapService.SetParam(device.Config, emergencyParam);
                Output.IsEmergencyButtonFire = _isEmergencyButtonFire.Checked;
                if (_isEmergencyButtonFire.Checked)
                {
                    emergencyButtonMemoryMapService.AddEmergency(OutputEmergency.EventButton.Fire);
                }

                emergencyParam = _memoryMapService.GetParam<CpxEmergencyButtonHelp>(device.Config);
                emergencyParam.IsEnabled = true;
                emergencyParam.SetButton(id, _isEmergencyButtonHelp.Checked);
                _memoryMapService.SetParam(device.Config, emergencyParam);
                Output.IsEmergencyButtonHelp = _isEmergencyButtonHelp.Checked;
                if (_isEmergencyButtonHelp.Checked)
                {
                    emergencyButtonMemoryMapService.AddEmergency(OutputEmergency.EventButton.Help);
                }

                emergencyParam = _memoryMapService.GetParam<CpxEmergencyButtonPanic>(device.Config);
                emergencyParam.IsEnabled = true;
                emergencyParam.SetButton(id, _isEmergencyButtonPanic.Checked);
                _memoryMapService.SetParam(device.Config, emergencyParam);
                Output.IsEmergencyButtonPanic = _isEmergencyButtonPanic.Checked;
                if (_isEmergencyButtonPanic.Checked)
                {
                    emergencyButtonMemoryMapService.AddEmergency(OutputEmergency.EventButton.Panic);
                }

                if (Support.NewWirelessKeypad)
                {
                    emergencyParam = _memoryMapService.GetParam<CpxEmergencyButtonSilentAlarm>(device.Config);
                    emergencyParam.IsEnabled = true;
                    emergencyParam.SetButton(id, _isEmergencyButtonSilentAlarm.Checked);
                    _memoryMapService.SetParam(device.Config, emergencyParam);
                    Output.IsEmergencyButtonSilentAlarm = _isEmergencyButtonSilentAlarm.Checked;
                    if (_isEmergencyButtonSilentAlarm.Checked)
                    {
                        emergencyButtonMemoryMapService.AddEmergency(OutputEmergency.EventButton.Silent);
                    }
                }

                Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_EmergencyButtons, (int)emergencyButtonMemoryMapService.Value));
            }

            var outputToAdd = OutputFactory.GetCpxWiredOutput(Output);
            outputToAdd.SnapLSections = Output.SnapLSections;
            device.WiredOutputs.Add(outputToAdd);
        }

        /// <summary>
        /// Sets the mask bit for each partition index below the device's partition count only when
        /// Output.Partitions holds that key with true. Example: {0:true, 2:false} with four
        /// partitions sets bit 0 and clears bits 1 to 3. The options parameter and both sections
        /// are then rewritten.
        /// </summary>
        private void UpdatePartitionContext(IDevice device, int id)
        {
            var partitionMask = _memoryMapService.GetParam<CpxOutputOptions>(device.Config, id);
            var checkableModels =  PartitionsGroup.Items.OfType<CheckableListItemModel>().ToList();
            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                bool isUsed = Output.Partitions.ContainsKey(i);
                if (isUsed)
                {
                    // For unused or remote outputs, each checkbox whose partition is a key in the
                    // dictionary is updated: checked for remote, cleared for unused.
                    if (IsUnused || IsRemote)
                    {
                        var partitionModel = checkableModels.FirstOrDefault(p => p.Id == i);
                        if (partitionModel != null)
                            partitionModel.Checked = !IsUnused && IsRemote;
                    }
                }

                bool containsPartition = isUsed && Output.Partitions[i];
                partitionMask.SetPartition(i, containsPartition);
            }
            _memoryMapService.SetParam(device.Config, partitionMask);
            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Options, partitionMask.Value));
            Output.AddOrUpdateSection(new SectionValue(SectionType.Partitions, Functions.GetPartitionsMask(Output.Partitions)));
        }
    }
}
