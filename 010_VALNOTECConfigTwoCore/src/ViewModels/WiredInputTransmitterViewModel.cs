/*
 * View model for one wired input of a transmitter device. It shows the response type, locked flag,
 * mode, sensitivity and interlocking settings as list items. Each item's change action copies an
 * edit into the WiredInputTransmitterObservable held in Input. UpdateContext later converts the
 * current selections into memory map parameters on the device configuration. The constructor
 * builds the items, groups them and attaches the actions. Initialize must then supply Input before
 * any action, property override, ViewAppearing or UpdateContext runs, because all of them
 * dereference it.
 */
using VALNOTEC.Config.Two.Core.Attributes;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Utils;
using GaltaLio.Utils.Enums;
using System;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Editor for a single wired input, grouped under GroupType.WiredInput and ordered by the input
    /// id.
    /// </summary>
    public class WiredInputTransmitterViewModel : DeviceWithPartitionsViewModel,
        ISearchViewModel,
        IContextUpdater,
        IInitializableViewModel<WiredInputTransmitterObservable>,
        IOrderedViewModel<uint>,
        IGroupedModel,
        IContextDisposableViewModel
    {
        #region Private Fileds

        /// <summary>
        /// Holds the response type, locked check, mode and sensitivity items in that display order;
        /// it is also the only group searched.
        /// </summary>
        private GroupListItemModel _generalOptionsGroup;

        /// <summary>
        /// Its item list is swapped between the armed and unarmed response type lists by
        /// RefreshResponseTypes.
        /// </summary>
        private readonly ComboBoxListItemModel _responseType;

        private readonly ComboBoxListItemModel _mode;

        /// <summary>
        /// Shown in milliseconds with custom values from 10 to 100000, while Input and the memory
        /// map store the value in tens of milliseconds.
        /// </summary>
        private readonly ComboBoxTimeItemModel _sensitivity;

        /// <summary>
        /// Stays hidden until the Locked response type is chosen, and is hidden again when another
        /// type is selected.
        /// </summary>
        private readonly CheckableListItemModel _isLocked;



        /// <summary>
        /// Holds only the interlocking check, which nests the violations slider and the duration.
        /// </summary>
        private GroupListItemModel _interlockinGroup;

        private readonly CheckableListItemModel _isInterlocking;

        /// <summary>
        /// Number of violations before interlocking, from 1 to 255 so it fits a byte.
        /// </summary>
        private readonly SliderListItemModel _interlockingDisruptionsSlider;

        /// <summary>
        /// Interlocking duration shown in minutes, with custom values from 1 to 65535; it is stored
        /// in tens of milliseconds.
        /// </summary>
        private readonly ComboBoxTimeItemModel _interlockingDuration;

        /// <summary>
        /// Null until Initialize receives a non-null observable.
        /// </summary>
        private WiredInputTransmitterObservable _input;

        /// <summary>
        /// Lists of response types containing LockedInput definition.
        /// </summary>
        private static readonly List<object> _armedResponseTypes = new List<object>()
        { InputResponseType.Locked, InputResponseType.Instant };

        /// <summary>
        /// Unlike the armed list, the unarmed list also offers Delayed.
        /// </summary>
        private static readonly List<object> _unarmedResponseTypes = new List<object>()
        { InputResponseType.Locked, InputResponseType.Instant, InputResponseType.Delayed };

        /// <summary>
        /// Reads and writes the transmitter parameters on the device configuration in
        /// UpdateContext.
        /// </summary>
        private readonly IMemoryMapService _memoryMapService;

        public WiredInputTransmitterViewModel(IMemoryMapService memoryMapService, GaltaLio.DataContext.IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.Details };
            _interlockinGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.Interlocking };
            // Starts with the unarmed list; RefreshResponseTypes narrows it on appearing when the
            // input is an arming input.
            _responseType = new ComboBoxListItemModel { Text = GaltaLio.Resources.Resource.ResponseType, ComboBoxItems = _unarmedResponseTypes };
            // Offers every InputMode value.
            _mode = new ComboBoxListItemModel { Text = GaltaLio.Resources.Resource.Mode, ComboBoxItems = Enum.GetValues(typeof(InputMode)).Cast<object>().ToList() };
            _sensitivity = new ComboBoxTimeItemModel
            {
                Text = GaltaLio.Resources.Resource.Sensitivity,
                ComboBoxItems = GaltaLio.Factories.TimeElementFactory.SignalTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel { Text = GaltaLio.Resources.Resource.Sensitivity, Min = 10, Max = 100000, Sufix = GaltaLio.Resources.Resource.UnitMilisecondSufix },
                CustomValueType = TimeValue.TimeType.MS
            };
            _isLocked = new CheckableListItemModel { Text = GaltaLio.Resources.Resource.Locked, IsVisible = false };
            _isInterlocking = new CheckableListItemModel { Text = GaltaLio.Resources.Resource.Interlocking };
            _interlockingDisruptionsSlider = new SliderListItemModel { Text = GaltaLio.Resources.Resource.AfterNumberOfViolations, Min = 1, Max = byte.MaxValue };
            _interlockingDuration = new ComboBoxTimeItemModel
            {
                Text = GaltaLio.Resources.Resource.Duration,
                ComboBoxItems = new List<object> { TimeElement.MIN_1, TimeElement.MIN_5, TimeElement.MIN_10, TimeElement.MIN_30, TimeElement.HOUR_1, TimeElement.CUSTOM },
                CustomValueSelector = new NumericListItemModel { Text = GaltaLio.Resources.Resource.Duration, Min = 1, Max = ushort.MaxValue, Sufix = GaltaLio.Resources.Resource.UnitMinuteSufix },
                CustomValueType = TimeValue.TimeType.MIN
            };

            // Group id and title both come from GroupType.WiredInput.
            Group = new GaltaLio.Models.ModelGroup { GroupId = (long)GroupType.WiredInput, GroupTitle = Functions.EnumDescriptionToString(GroupType.WiredInput) };
            // Groups are filled only after all item fields above exist; the actions attached next
            // dereference Input, so they must not fire before Initialize.
            InitializeGroups();
            AddActions();
        }

        #endregion Private Fileds

        #region Observable Properites

        public GroupListItemModel GeneralOptionsGroup
        {
            get { return _generalOptionsGroup; }
            set { SetProperty(ref _generalOptionsGroup, value); }
        }

        public GroupListItemModel InterlockinGroup
        {
            get { return _interlockinGroup; }
            set { SetProperty(ref _interlockinGroup, value); }
        }

        public WiredInputTransmitterObservable Input
        {
            get { return _input; }
            set { SetProperty(ref _input, value); }
        }

        #endregion Observable Properites

        #region Interface Properties

        /// <summary>
        /// Event thrown when order of items on list should be rearrenged
        /// </summary>
        public event Action Reorder;

        /// <summary>
        /// Field which contains information expressed by IOrderedViewModel interface
        /// </summary>
        public uint OrderKey => (uint) Input.Id;

        /// <summary>
        /// Property which contains information expressed by IGroupedModel interface
        /// </summary>
        public ModelGroup Group
        {
            get; set;
        }

        #endregion Interface Properties

        #region Overrides DeviceWithPartitionsViewModel

        /// <summary>
        /// Partition state is read from and written to the observable, so these overrides throw
        /// while Input is null.
        /// </summary>
        public override IDictionary<short, bool> Partitions => Input.Partitions;

        public override IList<ListItemPartitionModel> PartitionsInfo
        {
            get { return Input.PartitionInfo; }
            set { Input.PartitionInfo = value; }
        }

        #endregion Overrides DeviceWithPartitionsViewModel



        /// <summary>
        /// Property whcih says how device is called
        /// </summary>
        public override string Title => Input.DisplayName;


        #region Lifecycle

        /// <summary>
        /// Partitions and response type choices are refreshed each time the view appears, because
        /// IsArmingInput may have changed elsewhere.
        /// </summary>
        public override void ViewAppearing()
        {
            RefreshPartitions();
            RefreshResponseTypes();
        }

        /// <summary>
        /// Keeps the current choice across a list swap: the selection is read before ComboBoxItems
        /// is replaced and assigned back afterwards.
        /// </summary>
        private void RefreshResponseTypes()
        {
            var selectedItem = _responseType.SelectedItemObservable;
            _responseType.ComboBoxItems = Input.IsArmingInput ? _armedResponseTypes : _unarmedResponseTypes;
            _responseType.SelectedItem = selectedItem;
        }

        /// <summary>
        /// Method initializing groups
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _responseType,
                _isLocked,
                _mode,
                _sensitivity
            };

            // The slider and duration are children of the interlocking check rather than direct
            // members of the group.
            _isInterlocking.Items = new List<ListItemModel>
            {
                _interlockingDisruptionsSlider,
                _interlockingDuration
            };

            InterlockinGroup.Items = new List<ListItemModel>
            {
                _isInterlocking
            };
        }

        #endregion Lifecycle

        #region Initialization

        /// <summary>
        /// A null input is ignored and leaves any previous state in place.
        /// </summary>
        public void Initialize(WiredInputTransmitterObservable input)
        {
            if (input == null) return;
            Input = input;
            // The stored sensitivity is in tens of milliseconds and is converted to the
            // milliseconds the item displays.
            _sensitivity.LoadValueFrom(
                Converters.TenMilisecondsToMiliseconds(input.Sensitivity),
                false);

            _isInterlocking.Checked = input.IsInterlocking;
            // The stored duration is in tens of milliseconds and is converted to minutes for
            // display.
            _interlockingDuration.LoadValueFrom(
                Converters.TenMilisecondsToMinutes(input.InterlockingDuration),
                true);
            _interlockingDisruptionsSlider.Value = input.InterlockingViolations;
            _mode.SelectedItem = input.Mode;
            // The locked flag is read before the selection changes. If the response type action
            // runs on selection, a non-Locked type would write Input.IsLocked = false.
            var isLocked = input.IsLocked;
            // Picks the matching entry from the current list. The result is null when the stored
            // type is not offered, for example Delayed while the armed list is active.
            _responseType.SelectedItem = _responseType
                .ComboBoxItems
                .SingleOrDefault(e => (InputResponseType) e == input.ResponseType);

            // A locked input is displayed as Locked, while Input.ResponseType keeps its underlying
            // type.
            if (isLocked)
            {
                _responseType.SelectedItem = InputResponseType.Locked;
            }

            RefreshPartitions();
        }

        #endregion Initialization

        #region Actions

        private void AddActions()
        {
            // The cast assumes the selection is an InputMode.
            _mode.ChangeStateAction = () => { Input.Mode = (InputMode) _mode.SelectedItem; };
            _responseType.ChangeStateAction = () =>
            {
                // Ignores empty or non-enum selections.
                if(! (_responseType.SelectedItem is InputResponseType)) return;
                var responseType = (InputResponseType) _responseType.SelectedItemObservable;
                // Locked hides mode, response type and sensitivity and shows the checked locked
                // item. It does not touch Input.ResponseType, so the previous type is kept for
                // unlocking.
                if (responseType == InputResponseType.Locked)
                {
                    _isLocked.IsVisible = true;
                    _isLocked.Checked = true;
                    _mode.IsVisible = false;
                    _responseType.IsVisible = false;
                    _sensitivity.IsVisible = false;
                    Input.IsLocked = true;
                }
                else
                {
                    _mode.IsVisible = true;
                    _sensitivity.IsVisible = true;
                    _responseType.IsVisible = true;
                    _isLocked.IsVisible = false;
                    Input.ResponseType = responseType;
                    Input.IsLocked = false;
                }
            };
            // Unchecking the locked item reselects the stored response type, which brings the
            // hidden items back through the response type action. Checking it does nothing here.
            _isLocked.ChangeStateAction = () =>
            {
                if (!_isLocked.Checked)
                {
                    _responseType.SelectedItem = Input.ResponseType;
                    Input.IsLocked = false;
                    
                }
            };

            _interlockingDuration.ChangeStateAction = () =>
            {
                // Converts the chosen minutes to tens of milliseconds before storing them.
                Input.InterlockingDuration = (uint)Converters.MinutesToTenMiliseconds(_interlockingDuration
                    .SelectedValueInCustomValueType
                    .Value);
            };

            _isInterlocking.ChangeStateAction = () => { Input.IsInterlocking = _isInterlocking.Checked; };

            _interlockingDisruptionsSlider.ChangeStateAction = () =>
            {
                // Writes 0 violations while interlocking is off; UpdateContext applies the same
                // rule on its own, from the item values.
                Input.InterlockingViolations = _isInterlocking.Checked
                    ? (uint)_interlockingDisruptionsSlider.Value
                    : 0;
            };

            _sensitivity.ChangeStateAction = () =>
            {
                Input.Sensitivity = (uint)Converters.MilisecondsToTenMiliseconds(_sensitivity
                    .SelectedValueInCustomValueType
                    .Value);
            };
        }

        #endregion Actions

        #region Interface Methods

        /// <summary>
        /// Method implementing actions described in IContextUpdater Interface
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Parameter arrays are indexed from one, hence Id + 1. On devices with tamper input
            // support, ids above 8 are shifted down by the wired input count. For example, with 8
            // wired inputs, Input.Id 10 gives 11 and then 3.
            var id = Input.Id + 1;
            if (device.Properties.Support.TamperInput && id > 8)
            {
                id -= device.Counts.WiredInputs;
            }
            // Each parameter is read, changed only at index id and written back, so the values of
            // other inputs in the same parameter are preserved.
            var config = device.Config;

            var sensitivityParam =
              _memoryMapService.GetDtaParam<TransmitterInputsSensitivity>(config);
            // The value is taken from the sensitivity item, not from Input, and converted from
            // milliseconds to tens of milliseconds.
            var sensitivityValue = _sensitivity.SelectedValueInCustomValueType.Value;
            sensitivityParam.Values[id] = (uint)Converters.MilisecondsToTenMiliseconds(sensitivityValue);
            _memoryMapService.SetDtaParam(config, sensitivityParam);

            var interlockingPeriodParam =
              _memoryMapService.GetDtaParam<TransmitterWiredInputInterlockingPeriod>(config);
            // Interlocking duration goes from minutes to tens of milliseconds, as in the duration
            // change action.
            interlockingPeriodParam.Values[id] = (uint)Converters
                .MinutesToTenMiliseconds(_interlockingDuration.SelectedValueInCustomValueType.Value);
            _memoryMapService.SetDtaParam(config, interlockingPeriodParam);

            var interlockingViolationsParam =
                _memoryMapService.GetDtaParam<TransmitterWiredInputInterlockingViolations>(config);
            // A disabled interlocking writes 0 violations whatever the slider shows.
            interlockingViolationsParam.Values[id] =
                _isInterlocking.Checked ? (uint)_interlockingDisruptionsSlider.Value : 0;
            _memoryMapService.SetDtaParam(config, interlockingViolationsParam);

            // The mode is encoded as three bit flags. NO is set for Monostable, BistableImpulseP
            // and Pir. EOL is set for Bistable, BistableImpulse, BistableImpulseP and Pir. DEOL is
            // set for BistableImpulse and BistableImpulseP.
            var noInput = _memoryMapService.GetParam<TransmitterNOInput>(config);
            var eolInput = _memoryMapService.GetParam<TransmitterEOLInput>(config);
            var deolInput = _memoryMapService.GetParam<TransmitterDEOLInput>(config);

            // The `as InputMode?` conversion yields null for a missing selection, which clears
            // every flag. For example, Pir sets NO and EOL and clears DEOL.
            noInput.Set(id,
                _mode.SelectedItem as InputMode? == InputMode.Monostable
                || _mode.SelectedItem as InputMode? == InputMode.BistableImpulseP
                || _mode.SelectedItem as InputMode? == InputMode.Pir);

            eolInput.Set(id,
                _mode.SelectedItem as InputMode? == InputMode.Bistable
                || _mode.SelectedItem as InputMode? == InputMode.BistableImpulse
                || _mode.SelectedItem as InputMode? == InputMode.BistableImpulseP
                || _mode.SelectedItem as InputMode? == InputMode.Pir);

            deolInput.Set(
                id,
                _mode.SelectedItem as InputMode? == InputMode.BistableImpulse
                || _mode.SelectedItem as InputMode? == InputMode.BistableImpulseP);

            // All three flag parameters are written only after each has been updated for this id.
            _memoryMapService.SetParam(config, noInput);
            _memoryMapService.SetParam(config, eolInput);
            _memoryMapService.SetParam(config, deolInput);

            var inputDelayedParam =
              _memoryMapService.GetParam<TransmitterInputDelayed>(config);
            var inputLockedParam =
              _memoryMapService.GetParam<TransmitterInputLock>(config);

            // If nothing is selected, the nullable comparison is false and the delayed flag is
            // cleared. A locked input keeps the delayed flag of its underlying response type.
            inputDelayedParam.Set(id,
                ((Input.IsLocked ? Input.ResponseType : (InputResponseType?) _responseType.SelectedItem) == InputResponseType.Delayed));

            // The locked flag comes from Input rather than from the locked check item.
            inputLockedParam.Set(id,
                Input.IsLocked);

            _memoryMapService.SetParam(config, inputDelayedParam);
            _memoryMapService.SetParam(config, inputLockedParam);

        }

        /// <summary>
        /// Method implementing actions described in ISearchViewModel Interface
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message,
            SearchedElementsGroup searchedElementGroup)
        {
            // Only the general options group is searched; matches are labeled with the input's
            // display name.
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText,
                Input.DisplayName, this);
        }

        public void ContextDispose()
        {
            // Removes this input from the device's observable wired input list when the view
            // model's context is disposed.
            _context.ObservableDevice.WiredInputs.Remove(Input);
        }

        #endregion Interface Methods
    }
}
