/*
 * A view model that edits one wireless output of a CPX device and writes it back into the device
 * configuration. Initialize loads a CpxWirelessOutputObservable into list-item models for name,
 * zone number, output number, type, duration and emergency buttons. The change actions wired in
 * AddActions copy edits back onto the observable, and the _noActions counter mutes
 * RefreshOutputParams while the items are being filled. ViewAppearing rebuilds the zone and output
 * number choices from what other devices already use. UpdateContext then stores the values in
 * memory-map params and SNAP sections and adds a domain output, built by OutputFactory, to the
 * target device.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using GaltaLio.Factories;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Params.EmergencyButton;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Utils;
using GaltaLio.Domain.Causes;
using GaltaLio.DataContext;
using GaltaLio.Resources;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Device;
using System.Collections;
using GaltaLio.Domain.Errors;
using GaltaLio.Models.DataKeypad;
using GaltaLio.Models.Events.KeypadOperations;
using VALNOTEC.Config.Two.Core.ObservableDevice;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class WirelessOutputViewModel : DeviceWithPartitionsViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<CpxWirelessOutputObservable>, ISmartRuleConnector<IOutput>, ISearchViewModel, IContextUpdater
    {
        #region Properties

        /// <summary>
        /// Both partition members read and write through Output, so Initialize must have set Output
        /// before they are used.
        /// </summary>
        public override IDictionary<short, bool> Partitions => Output.Partitions;

        public override IList<ListItemPartitionModel> PartitionsInfo
        {
            get => Output.PartitionInfo;
            set => Output.PartitionInfo = value;
        }

        #region Common Properties

        private GroupListItemModel _generalOptionsGroup;
        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        private CpxWirelessOutputObservable _output;
        public CpxWirelessOutputObservable Output
        {
            get => _output;
            set => SetProperty(ref _output, value);
        }

        /// <summary>
        /// Without zone support the key is the output Id offset by 256 (Id 3 gives 259). With zone
        /// support it is the wireless device number, which is why UpdateZoneNumber raises Reorder
        /// after changing that number.
        /// </summary>
        public uint OrderKey
        {
            get
            {
                if (!_zonesAvailable)
                    return Output.Id + 256u;

                return Output.WirelessDevice.Number;
            }
        }

        public virtual ModelGroup Group { get; set; }

        private readonly TextListItemModel _name;

        private readonly ComboBoxListItemModel _zoneNumber;
        private readonly ComboBoxListItemModel _outputNumber;

        private readonly ComboBoxListItemModel _type;
        private readonly ComboBoxTimeItemModel _duration;

        /// <summary>
        /// Returns a fresh list in a fixed order. The first slot always holds ALWAYS here, and
        /// UpdateOutputDurationList later swaps it for the element that suits the selected output
        /// type.
        /// </summary>
        private IList<object> GetDurationItems()
        {
            return new List<object>
            {
                    TimeElement.ALWAYS,
                    TimeElement.SEC_1,
                    TimeElement.SEC_2,
                    TimeElement.SEC_4,
                    TimeElement.SEC_8,
                    TimeElement.SEC_16,
                    TimeElement.SEC_32,
                    TimeElement.HOUR_24,
                    TimeElement.MIN_25,
                    TimeElement.MIN_45,
                    TimeElement.MIN_10,
                    TimeElement.CUSTOM
                };
        }

        public override string Title => Output.DisplayNameWithNumber;

        #endregion

        #region Emergency Buttons

        private GroupListItemModel _emergencyButtonsGroup;

        public GroupListItemModel EmergencyButtonsGroup
        {
            get => _emergencyButtonsGroup;
            set => SetProperty(ref _emergencyButtonsGroup, value);
        }

        private readonly CheckableWithIconListItemModel _isEmergencyButtonFire;
        private readonly CheckableWithIconListItemModel _isEmergencyButtonHelp;
        private readonly CheckableWithIconListItemModel _isEmergencyButtonPanic;

        private bool _emergencyButtonsGroupIsVisible;
        public bool EmergencyButtonsGroupIsVisible
        {
            get => _emergencyButtonsGroupIsVisible;
            set => SetProperty(ref _emergencyButtonsGroupIsVisible, value);
        }

        #endregion

        /// <summary>
        /// Taken once in the constructor from the WirelessSirenWithZones support flag. It decides
        /// whether the zone number item is shown, which group the model belongs to, and how
        /// OrderKey is computed.
        /// </summary>
        private bool _zonesAvailable { get; set; }

        #endregion

        #region Fields

        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Reentrancy counter rather than a flag. Every caller increments it before changing list
        /// items and decrements it afterwards, and RefreshOutputParams does its work only when the
        /// count is zero.
        /// </summary>
        private int _noActions;

        /// <summary>
        /// Builds every list item and then calls InitializeGroups and AddActions in that order. The
        /// group lists and change actions therefore exist before any Initialize call, and the
        /// partitions subscription is held strongly in _subscriptionTokens.
        /// </summary>
        public WirelessOutputViewModel(IMemoryMapService memoryMapService, IDataContext context) : base(context)
        {
            _memoryMapService = memoryMapService;
            _zonesAvailable = context.CurrentContext.Properties.Support.WirelessSirenWithZones;
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _emergencyButtonsGroup = new GroupListItemModel { Text = Resource.EmergencyButtons };
            _name = new TextListItemModel(31) { Text = Resource.Name };
            _zoneNumber = new ComboBoxListItemModel { Text = Resource.ZoneNumber };
            _outputNumber = new ComboBoxListItemModel { Text = Resource.OutputNumber };
            _type = WiredOutputViewModel.NewType();
            // A custom duration is typed in seconds, from 1 to 86400, and CustomValueType is SEC
            // so that the selected value and the custom value share the same unit.
            _duration = new ComboBoxTimeItemModel
            {
                Text = Resource.Duration,
                CustomValueSelector = new NumericListItemModel { Text = Resource.Duration, Min = 1, Max = 86400, Sufix = Resource.UnitSecondSufix },
                CustomValueType = TimeValue.TimeType.SEC
            };
            _isEmergencyButtonFire = new CheckableWithIconListItemModel { Text = Resource.MonitorEventEvent_KEYPAD_ALARM_FIRE };
            _isEmergencyButtonHelp = new CheckableWithIconListItemModel { Text = Resource.MonitorEventEvent_KEYPAD_ALARM_HELP };
            _isEmergencyButtonPanic = new CheckableWithIconListItemModel { Text = Resource.EmergencyButton };
            // Starts as DevicesWithZones. InitializeGroups, called just after, switches it to
            // Output when zones are unavailable, so this assignment has to come first.
            Group = new ModelGroup { GroupId = (long)GroupType.DevicesWithZones, GroupTitle = Functions.EnumDescriptionToString(GroupType.DevicesWithZones) };

            InitializeGroups();
            AddActions();
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }

        /// <summary>
        /// Raised only by UpdateZoneNumber, after the wireless device number that OrderKey depends
        /// on has changed.
        /// </summary>
        public event Action Reorder;
        public IOutput Connector => Output;
        /// <summary>
        /// Assigned from outside. It must be set before Initialize, because
        /// InitializeEmergencyButtons, the type change action and UpdateContext all read it.
        /// </summary>
        public DeviceSupportedProperties Support { get; set; }

        #endregion

        /// <summary>
        /// Lets the base class handle the message, then rewrites this output's partition params in
        /// the current device config right away.
        /// </summary>
        protected override void PartitionsChanged(PartitionsChangedMessage obj)
        {
            base.PartitionsChanged(obj);
            // Partition params for wireless outputs are indexed without the wired outputs, as Id
            // already is.
            var id = (int)Output.Id;
            UpdatePartitionContext(_context.CurrentContext, id);
        }

        /// <summary>
        /// Adds the general options and partitions groups, plus a serial number entry, to the
        /// search results, each labelled with the output's display name.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
            SearchAssistant.AddGroup(sender, _partitionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
            SearchAssistant.AddSearchElement(sender, Resource.Details, $"{Resource.SerialNumber}: {Output.WirelessDevice.SerialNumberReadable}", searchedElementGroup, message.SearchText, Output.DisplayName, this);
        }

        /// <summary>
        /// The zone and output number lists are rebuilt on every appearance, because other devices
        /// may have taken or freed numbers since the view was last shown.
        /// </summary>
        public override void ViewAppearing()
        {
            UpdateZoneNumberList();
            UpdateOutputNumberList();

            // Fills the duration items only when they are empty. Initialize normally fills them
            // already, so this covers a view shown before Initialize.
            if (_duration.ComboBoxItems.Count == 0)
                _duration.ComboBoxItems = GetDurationItems();

            RefreshPartitions();
            UpdateOutputDurationList();
        }

        /// <summary>
        /// Keeps the first duration item in step with the output type. For example, when the type
        /// becomes Siren and the first item is still ALWAYS, the first item is replaced with
        /// SIRENOUT and the selection is restored afterwards.
        /// </summary>
        private void UpdateOutputDurationList()
        {
            // Bistable means the selected element's enum name begins with ALWAYS. This is read
            // before the items change, so the old selection decides how the selection is restored.
            var isBistable = Enum.GetName(typeof(TimeElement), (TimeElement)_duration.SelectedItem).StartsWith("ALWAYS");

            var customValue = _duration.CustomValue;
            var isCustomValue = _duration.CustomValue != null;
            var prevSelectedItem = _duration.SelectedItem;

            var alwaysValue = GetAlwaysElementValue();
            var first = (TimeElement)_duration.ComboBoxItems.First();

            // Raising the counter makes any RefreshOutputParams reached while the items and
            // selection change return without writing to Output.
            _noActions++;

            // When the first item already matches the type, nothing is touched and the current
            // selection stays as it is.
            if (first != alwaysValue)
            {
                var items = _duration.ComboBoxItems.ToArray();
                items[0] = GetAlwaysElementValue();
                _duration.ComboBoxItems[0] = GetAlwaysElementValue();

                // The list is reassigned, then emptied, and the selection cleared before the
                // edited array is set, so the selection is rebuilt against the new items.
                _duration.ComboBoxItems = _duration.ComboBoxItems;
                _duration.ComboBoxItems = new List<object>();

                _duration.SelectedItem = null;

                _duration.ComboBoxItems = items;

                // A custom value wins over the selection. Otherwise a bistable choice moves to the
                // new first element, and a timed choice keeps its previous item.
                if (!isCustomValue)
                {
                    _duration.SelectedItem = isBistable ? _duration.ComboBoxItems.First() : prevSelectedItem;
                }
                else
                {
                    _duration.CustomValue = customValue;
                }
            }

            _noActions--;
        }

        /// <summary>
        /// Maps the selected OutputType to the element shown in the first duration slot. Both a
        /// missing or non-OutputType selection and any unlisted type give ALWAYS.
        /// </summary>
        private TimeElement GetAlwaysElementValue()
        {
            if (!(_type.SelectedItem is OutputType))
                return TimeElement.ALWAYS;

            switch ((OutputType)_type.SelectedItem)
            {
                case OutputType.Bell:
                    return TimeElement.BELLOUT;
                case OutputType.Siren:
                    return TimeElement.SIRENOUT;
                case OutputType.Flash:
                    return TimeElement.FLASHING;
                case OutputType.Disarm:
                    return TimeElement.DISARM;
                case OutputType.Fire:
                    return TimeElement.FIREOUT;
                case OutputType.Strobe:
                    return TimeElement.STROBEOUT;
                default:
                    return TimeElement.ALWAYS;
            }
        }

        /// <summary>
        /// A null output is ignored and leaves the previous state in place. Every item is filled
        /// while _noActions is raised, so the change actions do not push half-loaded values back
        /// into Output. RefreshOutputParams and RefreshPartitions then run once on the finished
        /// state.
        /// </summary>
        public void Initialize(CpxWirelessOutputObservable output)
        {
            if (output == null)
            {
                return;
            }

            Output = output;

            _name.Value = output.Name;
            _name.Hint = output.WirelessDevice.ToString();

            _noActions++;
            _duration.ComboBoxItems = GetDurationItems();

            // Selects the combo entry whose OutputType equals the stored type. If no entry
            // matches, the selection becomes null.
            _type.SelectedItem = _type.ComboBoxItems.SingleOrDefault(e => (OutputType)e == output.Type);
            var duration = output.Duration;

            // A stored duration of 0 on a timed output selects SEC_1 first. LoadValueFrom below
            // then receives the 0.
            if (duration == 0 && !output.IsBistable)
            {
                _duration.SelectedItem = TimeElement.SEC_1;
            }

            // Bistable outputs select the first-slot element for their type instead of loading a
            // seconds value.
            if (output.IsBistable)
            {
                _duration.SelectedItem = GetAlwaysElementValue();
            }
            else
            {
                _duration.LoadValueFrom(TimeValue.TimeType.SEC, duration, false);
            }

            InitializeEmergencyButtons(output);

            _noActions--;

            // Runs only after the counter is back to zero, so this call really applies the loaded
            // selections.
            RefreshOutputParams();
            RefreshPartitions();
        }

        /// <summary>
        /// Connects the list items to the model. The name is copied straight to Output, while the
        /// type, duration and output number changes all go through RefreshOutputParams.
        /// </summary>
        private void AddActions()
        {
            _name.ChangeStateAction = () =>
            {
                Output.Name = _name.Value;
            };

            _type.ChangeStateAction = () =>
            {
                if (!(_type.SelectedItemObservable is OutputType))
                    return;

                var type = (OutputType)_type.SelectedItemObservable;

                // An Unused output hides its partitions. The emergency buttons also need device
                // support for them.
                PartitionGroupIsVisible = type != OutputType.Unused;
                EmergencyButtonsGroupIsVisible = Support.EmergencyButtons && type != OutputType.Unused;

                Output.Type = type;
                RefreshOutputParams();
                UpdateOutputDurationList();
            };

            // A duration change only recomputes IsBistable and Duration. Output has no separate
            // duration setter.
            _duration.ChangeStateAction = RefreshOutputParams;

            // On devices whose wireless sirens have no zones, the zone selection mirrors the
            // output number, so the two stay equal.
            _outputNumber.ChangeStateAction = () =>
            {
                if (_context.CurrentContext.Properties.Support.WirelessSirenWithoutZones)
                {
                    _zoneNumber.SelectedItem = _outputNumber.SelectedItem;
                }
                RefreshOutputParams();
            };
        }

        /// <summary>
        /// Does nothing while _noActions is non-zero. Otherwise it raises the counter itself, so
        /// that UpdateOutputDurationList and any change actions it sets off cannot reenter.
        /// </summary>
        private void RefreshOutputParams()
        {
            if (_noActions == 0)
            {
                _noActions++;

                var isBistable = Enum.GetName(typeof(TimeElement), (TimeElement)_duration.SelectedItem).StartsWith("ALWAYS");

                Output.IsBistable = isBistable;

                var type = (OutputType)_type.SelectedItemObservable;

                // The duration item is hidden for Unused and Fire outputs. Its value is still
                // written to Output.Duration below.
                _duration.IsVisible = type != OutputType.Unused && type != OutputType.Fire;

                // The duration is stored in the custom value unit, which is seconds.
                Output.Duration = (uint)_duration.SelectedValueObservableInCustomValueType.Value;

                UpdateOutputDurationList();

                _noActions--;

                // Help and Panic buttons are shown only for timed outputs. This runs after the
                // counter drops, using the IsBistable value just written.
                _isEmergencyButtonHelp.IsVisible = !Output.IsBistable;
                _isEmergencyButtonPanic.IsVisible = !Output.IsBistable;
            }
        }

        /// <summary>
        /// Runs when the zone selection changes. It returns early when zones are unsupported, when
        /// the list is empty, when nothing is selected, or when the selection is not an int.
        /// </summary>
        private void UpdateZoneNumber()
        {
            if (!_zonesAvailable)
                return;

            if (_zoneNumber.ComboBoxItems.Count == 0 || _zoneNumber.SelectedItemObservable == null)
                return;

            if (!(_zoneNumber.SelectedItemObservable is int value))
                return;

            // The combo shows 1-based zone numbers and the device stores them 0-based, so
            // selecting 5 sets the number to 4.
            var num = (short)(value - 1);

            if (Output.WirelessDevice.Number != num)
            {
                Output.WirelessDevice.Number = (uint)num;
                RaisePropertyChanged(() => Output);

                _name.Hint = Output.WirelessDevice.ToString();

                // OrderKey uses this number when zones are available, so listeners get the chance
                // to re-sort.
                Reorder?.Invoke();
            }
        }

        /// <summary>
        /// Copies the three stored button flags into the checkboxes and picks each icon with
        /// EmergencyIconResource. SVG icons are used when the device supports the new wireless
        /// keypad.
        /// </summary>
        private void InitializeEmergencyButtons(CpxWiredOutputObservable output)
        {
            _isEmergencyButtonFire.Checked = output.IsEmergencyButtonFire;
            _isEmergencyButtonFire.IsSvgImage = Support.NewWirelessKeypad;
            _isEmergencyButtonFire.IconResourceName = output.EmergencyIconResource(Support, "Fire");

            _isEmergencyButtonHelp.Checked = output.IsEmergencyButtonHelp;
            _isEmergencyButtonHelp.IsSvgImage = Support.NewWirelessKeypad;
            _isEmergencyButtonHelp.IconResourceName = output.EmergencyIconResource(Support, "Help");

            _isEmergencyButtonPanic.Checked = output.IsEmergencyButtonPanic;
            _isEmergencyButtonPanic.IsSvgImage = Support.NewWirelessKeypad;
            _isEmergencyButtonPanic.IconResourceName = output.EmergencyIconResource(Support, "Panic");
        }

        /// <summary>
        /// Offers zones 1 to Counts.Zones that no other device uses, plus this output's own zone.
        /// For example, with 4 zones, a wireless input on Id 1 and this output on 2, the items are
        /// 1, 3 and 4.
        /// </summary>
        private void UpdateZoneNumberList()
        {
            if (!_zonesAvailable)
                return;

            var count = _context.ObservableDevice.Counts.Zones;

            var zones = new List<object>(count);

            for (var i = 0; i < count; i++)
            {
                // A zone index counts as used when a wireless input or wired input has it as Id,
                // another wireless output has it as device number, or a smart input device has it
                // as LineIn.
                if (!(
                      _context.ObservableDevice.WirelessInputs.Any(el => el.Id == i) ||
                      _context.ObservableDevice.WirelessOutputs.Any(el => el.WirelessDevice.Number == i) ||
                      _context.ObservableDevice.WiredInputs.Any((IInput el) => el.Id == i) ||
                      _context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any((ISmartDeviceInput el) => el.LineIn == i)) ||
                      Output.WirelessDevice.Number == i)
                {
                    zones.Add(i + 1);
                }
            }

            // The handler is detached while the items are replaced and then attached again, so the
            // list swap does not rewrite the number. Removing it first also keeps a single copy
            // after repeated appearances.
            _zoneNumber.ChangeStateAction -= UpdateZoneNumber;
            _zoneNumber.ComboBoxItems = zones;
            _zoneNumber.ChangeStateAction += UpdateZoneNumber;

            // Reselects this output's stored 0-based number shown as 1-based. If it is not in the
            // list, the selection becomes null.
            _zoneNumber.SelectedItem = _zoneNumber.ComboBoxItems.FirstOrDefault(o =>
                (int)o == Output.WirelessDevice.Number + 1);
        }

        /// <summary>
        /// Converts the selected output number back to an Id through the device. The resync counter
        /// becomes the number minus one, so number 3 gives 2, and numbers of 0 or below give 0.
        /// </summary>
        private void UpdateOutputNumber()
        {
            if (!(_context.CurrentContext is ICpxDevice device))
                return;

            if (_outputNumber.ComboBoxItems.Count == 0 || _outputNumber.SelectedItemObservable == null)
                return;

            var num = (int)_outputNumber.SelectedItemObservable;
            var id = (ushort)device.WirelessOutputNumberToId(num);

            Output.Id = id;
            Output.WirelessDevice.KeeloqCounter.Resync = (ushort)(num > 0 ? num - 1 : 0);
        }

        /// <summary>
        /// Offers each wireless output index not used as the Id of another wireless output, and not
        /// taken by a smart output device, plus this output's own Id. Each offered index is shown
        /// as the number the device maps it to.
        /// </summary>
        private void UpdateOutputNumberList()
        {
            if (!(_context.CurrentContext is ICpxDevice device))
                return;

            var deviceCounts = _context.ObservableDevice;
            var outputCount = deviceCounts.Counts.WirelessOutputs;
            var maxWiredOutputs = deviceCounts.Counts.WiredOutputs;

            var nums = new List<object>(outputCount);

            for (var i = 0; i < outputCount; i++)
            {
                // Smart device outputs count lines after the wired outputs, so wireless index i
                // collides with LineOut equal to the wired output count plus i.
                if (!(
                      _context.ObservableDevice.WirelessOutputs.Any(
                          el =>
                              el.Id == i) ||
                      _context.ObservableDevice.SmartDevices.OfType<ISmartDeviceOutput>().Any(
                        el =>
                            el.LineOut == (maxWiredOutputs + i))) ||
                      Output.Id == i)
                {
                    var num = device.WirelessOutputIdToNumber(i);
                    nums.Add(num);
                }
            }

            // UpdateOutputNumber is added next to the lambda set in AddActions, so a selection
            // change runs both. Removing it before adding keeps a single copy.
            _outputNumber.ChangeStateAction -= UpdateOutputNumber;
            _outputNumber.ComboBoxItems = nums;
            _outputNumber.ChangeStateAction += UpdateOutputNumber;

            _outputNumber.SelectedItem = _outputNumber.ComboBoxItems.FirstOrDefault(
                o => (int)o == device.WirelessOutputIdToNumber(Output.Id));
        }

        /// <summary>
        /// Fills the general and emergency groups, and then sets up partitions through the base
        /// class.
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name,
                _zoneNumber,
                _outputNumber,
                _type,
                _duration
            };

            EmergencyButtonsGroup.Items = new List<ListItemModel>
            {
                _isEmergencyButtonFire,
                _isEmergencyButtonHelp,
                _isEmergencyButtonPanic
            };

            // Without zone support the zone number item is dropped, and the model moves to the
            // Output group.
            if (!_zonesAvailable)
            {
                GeneralOptionsGroup.Items.Remove(_zoneNumber);
                Group.GroupId = (long)GroupType.Output;
                Group.GroupTitle = GroupType.Output.EnumDescriptionToString();
            }

            InitializePartitions();
        }

        /// <summary>
        /// Publishes a removal request with a callback that closes this view.
        /// </summary>
        public void Remove()
        {
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () => await CloseCommand()));
        }

        /// <summary>
        /// Does nothing unless the device is a CPX device. Otherwise it clears the SNAP sections,
        /// writes this output's params to device.Config, rebuilds the sections and adds a new
        /// domain output to the device. The sections must be cleared first, because
        /// AddOrUpdateSection only adds to or updates the list.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!(device is ICpxDevice context))
                return;

            var outputId = Output.Id;

            Output.SnapLSections.Clear();

            Output.AddOrUpdateSection(new SectionValue(SectionType.SerialNumber, 
                Functions.WirelessDeviceSerialNumberToString(Output.WirelessDevice.SerialNumber, true)));

            // The LineOut section carries the device's number for this output, not its Id.
            Output.AddOrUpdateSection(new SectionValue(SectionType.LineOut, 1, context.WirelessOutputIdToNumber(Output.Id)));

            // The sync section is written only when the counter is non-zero.
            if (Output.WirelessDevice.KeeloqCounter.Sync != 0)
            {
                Output.AddOrUpdateSection(new SectionValue(SectionType.SyncNumber, 
                    Output.WirelessDevice.KeeloqCounter.Sync));
            }

            UpdatePartitionContext(device, outputId);

            var pName = _memoryMapService.GetParam<CpxWirelessOutputName>(device.Config, outputId);
            pName.Value = _name.Value;
            _memoryMapService.SetParam(device.Config, pName);

            Output.AddOrUpdateSection(new SectionValue(SectionType.NameOutputWireless, pName.Value));

            var pDuration = _memoryMapService.GetParam<CpxWirelessOutputDuration>(device.Config, outputId);
            // The selected duration in seconds is converted with
            // Converters.SecondsToTenMiliseconds before it is stored in the param.
            var duration = Converters.SecondsToTenMiliseconds((uint)_duration.SelectedValueInCustomValueType.Value);
            pDuration.Value = duration;
            _memoryMapService.SetParam(device.Config, pDuration);

            var pType = _memoryMapService.GetParam<CpxWirelessOutputType>(device.Config, outputId);
            pType.Value = (byte)(OutputType)_type.SelectedItemObservable;
            _memoryMapService.SetParam(device.Config, pType);

            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Type, pType.Value));

            // With zone support the siren also occupies a zone: its LineIn section is the 1-based
            // zone number, and that zone gets siren mode, the output's name and this output's
            // partitions.
            if (Support.WirelessSirenWithZones)
            {
                var num = (int)Output.WirelessDevice.Number;

                Output.AddOrUpdateSection(new SectionValue(SectionType.LineIn, 1, num + 1));

                var pMode = _memoryMapService.GetParam<CpxInputMode>(device.Config, num);
                pMode.Mode = InputMode.Siren;
                _memoryMapService.SetParam(device.Config, pMode);

                Output.AddOrUpdateSection(new SectionValue(SectionType.InputData_Mode, pMode.Value));

                var pNameZ = _memoryMapService.GetParam<CpxInputName>(device.Config, num);
                pNameZ.Value = _name.Value;
                _memoryMapService.SetParam(device.Config, pNameZ);

                Output.AddOrUpdateSection(new SectionValue(SectionType.Name, pNameZ.Value));

                // Here the resync counter takes the output Id, replacing the value
                // UpdateOutputNumber derived from the output number.
                Output.WirelessDevice.KeeloqCounter.Resync = Output.Id;
                Output.WirelessDevice.Number = (uint)num;
            }
            else
            {
                // Without zones the wireless device number follows the output Id.
                Output.WirelessDevice.Number = outputId;
            }

            if (Support.EmergencyButtons)
            {
                // Emergency button params are indexed across wired and wireless outputs, so
                // wireless Id 2 with 4 wired outputs uses index 6.
                var outputNum = Output.Id + _context.CurrentContext.Counts.WiredOutputs;
                // Starts from a fixed base value. Each checked button is then added, and the
                // result is stored on the siren and in the emergency buttons section.
                var emergency = new OutputEmergency { Value = (OutputEmergency.EventButton)8 };

                var pEmergencyFire = _memoryMapService.GetParam<CpxEmergencyButtonFire>(device.Config);
                pEmergencyFire.IsEnabled = true;
                pEmergencyFire.SetButton(outputNum, _isEmergencyButtonFire.Checked);
                _memoryMapService.SetParam(device.Config, pEmergencyFire);
                Output.IsEmergencyButtonFire = _isEmergencyButtonFire.Checked;

                if (_isEmergencyButtonFire.Checked)
                    emergency.AddEmergency(OutputEmergency.EventButton.Fire);

                var pEmergencyHelp = _memoryMapService.GetParam<CpxEmergencyButtonHelp>(device.Config);
                pEmergencyHelp.IsEnabled = true;
                pEmergencyHelp.SetButton(outputNum, _isEmergencyButtonHelp.Checked);
                _memoryMapService.SetParam(device.Config, pEmergencyHelp);
                Output.IsEmergencyButtonHelp = _isEmergencyButtonHelp.Checked;

                if (_isEmergencyButtonHelp.Checked)
                    emergency.AddEmergency(OutputEmergency.EventButton.Help);

                var pEmergencyPanic = _memoryMapService.GetParam<CpxEmergencyButtonPanic>(device.Config);
                pEmergencyPanic.IsEnabled = true;
                pEmergencyPanic.SetButton(outputNum, _isEmergencyButtonPanic.Checked);
                _memoryMapService.SetParam(device.Config, pEmergencyPanic);
                Output.IsEmergencyButtonPanic = _isEmergencyButtonPanic.Checked;

                if (_isEmergencyButtonPanic.Checked)
                    emergency.AddEmergency(OutputEmergency.EventButton.Panic);

                if (Output.WirelessDevice is ISirenWithEmergencyButtons d)
                {
                    d.EmergencyButtons = (int)emergency.Value;
                }

                Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_EmergencyButtons, (int)emergency.Value));
            }

            // The domain output is built from the observable, then takes the sections built above
            // before it is added to the device.
            var cOutput = OutputFactory.GetWirelessOutput(Output);

            cOutput.SnapLSections = Output.SnapLSections;

            context.WirelessOutputs.Add(cOutput);
        }

        /// <summary>
        /// Writes one enable bit per partition index from 0 to Counts.Partitions minus 1 into the
        /// output options param. Indexes missing from Output.Partitions count as off. The matching
        /// section is added, and the zone is updated too when zones are supported.
        /// </summary>
        private void UpdatePartitionContext(IDevice device, int outputId)
        {
            // set output 

            var pPartition = _memoryMapService.GetParam<CpxWirelessOutputOptions>(device.Config, outputId);

            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                var partChk = Output.Partitions.ContainsKey(i) && Output.Partitions[i];
                pPartition.SetPartition(i, partChk);
            }

            _memoryMapService.SetParam(device.Config, pPartition);

            Output.AddOrUpdateSection(new SectionValue(SectionType.OutputData_Options, pPartition.Value));

            // set zone

            if (Support.WirelessSirenWithZones)
            {
                // The zone that carries this siren gets the same partition bits, is enabled, and
                // adds both its options and a partition mask section.
                var num = (int)Output.WirelessDevice.Number;

                var pPartitionZ = _memoryMapService.GetParam<CpxInputOptions>(device.Config, num);

                for (short i = 0; i < device.Counts.Partitions; i++)
                {
                    var partChk = Output.Partitions.ContainsKey(i) && Output.Partitions[i];
                    pPartitionZ.SetPartition(i, partChk);
                }

                pPartitionZ.IsDisabled = false;

                _memoryMapService.SetParam(device.Config, pPartitionZ);

                Output.AddOrUpdateSection(new SectionValue(SectionType.InputData_Options, pPartitionZ.Value));
                Output.AddOrUpdateSection(new SectionValue(SectionType.Partitions, Output.Partitions.GetPartitionsMask()));
            }

        }
    }
}
