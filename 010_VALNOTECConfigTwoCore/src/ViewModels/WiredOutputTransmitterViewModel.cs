/*
 * Edits one wired output of a transmitter device: it builds the list-item models for the output's
 * settings screen, fills them from a WiredOutputTransmitterObservable and the device memory map,
 * and writes them back. The constructor builds the groups and wires the change callbacks, so it
 * needs the data context's counts and support flags at construction time. Initialize then loads
 * one output and fills the event-control tree, and ViewAppearing refreshes the values that can
 * change elsewhere. Most callbacks only copy values into Output, and UpdateContext later turns
 * Output into memory-map parameters. The _isInitializing flag mutes the input-state callbacks
 * while Initialize loads values.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain;
using GaltaLio.Interfaces;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Extensions;
using GaltaLio.DataContext;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Holds one output's settings view. Initialize must run before Title, OrderKey, Search or
    /// UpdateContext are used, because they read Output and Support, and Initialize is what sets
    /// them.
    /// </summary>
    public class WiredOutputTransmitterViewModel : BaseViewModel, ISearchViewModel, IContextUpdater, IInitializableViewModel<WiredOutputTransmitterObservable>, IOrderedViewModel<uint>, IGroupedModel, IContextDisposableViewModel
    {
        #region Constructors

        /// <summary>
        /// Builds every list item once and keeps it for the object's lifetime. Initialize only
        /// reloads values into these same instances, so the item references stored in the groups
        /// stay valid.
        /// </summary>
        public WiredOutputTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService)
        {
            _context = context;
            _memoryMapService = memoryMapService;
            // The reaction-time choices put TimeElement.ALWAYS in front of the shared signal time
            // elements. A custom value is entered in milliseconds, between 10 and 100000.
            _reactionTime = new ComboBoxTimeItemModel
            {
                Text = Resource.OutputReactionTime,
                ComboBoxItems = new List<object> { TimeElement.ALWAYS }.Concat(GaltaLio.Factories.TimeElementFactory.SignalTimeElements.Cast<object>()).ToList(),
                CustomValueSelector = new NumericListItemModel { Text = Resource.OutputReactionTime, Min = 10, Max = 100000, Sufix = Resource.UnitMilisecondSufix },
                CustomValueType = TimeValue.TimeType.MS
            };
            _isWhenMobileDataWatchdog = new CheckableListItemModel { Text = Resource.WhenMobileDataWatchdog };
            _isWhenMobileNetworkWatchdog = new CheckableListItemModel { Text = Resource.WhenMobileNetworkWatchdog };
            _isWhenEthernetWatchdog = new CheckableListItemModel { Text = Resource.WhenEthernetWatchdog };
            _isWhenWifiDataWatchdog = new CheckableListItemModel { Text = Resource.WhenWifiDataWatchdog };
            _isNoGsmSignal = new CheckableListItemModel { Text = Resource.NoGsmSignal };
            _isNoWifiSignal = new CheckableListItemModel { Text = Resource.NoWifiSignal };
            // Unlike the other checkboxes, this one gets no Text here.
            _isNoConnectionToServer = new CheckableListItemModel();
            _isWhenIncomingCallDetectedFromNumber = new CheckableListItemModel { Text = Resource.WhenIncomingCallDetectedFromNumber };
            _incomingPhoneNumbers = new List<PhoneNumberListItemModel>();
            _isDepententOnStateTransitions = new CheckableListItemModel { Text = Resource.DependentOnStateTransitions };
            // Same custom-value range as the reaction time, but without the ALWAYS entry in front
            // of the list.
            _timeOfOutputActivation = new ComboBoxTimeItemModel
            {
                Text = Resource.TimeOfOutputActivation,
                ComboBoxItems = GaltaLio.Factories.TimeElementFactory.SignalTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel { Text = Resource.TimeOfOutputActivation, Min = 10, Max = 100000, Sufix = Resource.UnitMilisecondSufix },
                CustomValueType = TimeValue.TimeType.MS
            };
            // Filled by Initialize with the event combo boxes whose stored action is not
            // DoNothing.
            _comboBoxesWithActions = new List<ComboBoxListItemModel>();
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _additionalActivationConditionsGroup = new GroupListItemModel { Text = Resource.AdditionalActivationConditions };
            _advancedSettingsGroup = new GroupListItemModel { Text = Resource.Advanced };
            _eventsControlGroup = new GroupListItemModel { Text = Resource.Events };
            // Places this view model under the WiredOutput group, using the enum's description as
            // the group title.
            Group = new GaltaLio.Models.ModelGroup { GroupId = (long)GroupType.WiredOutput, GroupTitle = Functions.EnumDescriptionToString(GroupType.WiredOutput) };
            // InitializeGroups runs before AddActions. It does not touch Output, which is still
            // null at this point.
            InitializeGroups();
            AddActions();
        }

        #endregion

        #region IViewModel implementation

        public GroupListItemModel GeneralOptionsGroup { get => _generalOptionsGroup; set => SetProperty(ref _generalOptionsGroup, value); }
        public GroupListItemModel AdditionalActivationConditionsGroup { get => _additionalActivationConditionsGroup; set => SetProperty(ref _additionalActivationConditionsGroup, value); }
        public GroupListItemModel AdvancedSettingsGroup { get => _advancedSettingsGroup; set => SetProperty(ref _advancedSettingsGroup, value); }
        public GroupListItemModel EventsControlGroup { get => _eventsControlGroup; set => SetProperty(ref _eventsControlGroup, value); }
        public WiredOutputTransmitterObservable Output { get => _output; set => SetProperty(ref _output, value); }
        /// <summary>
        /// Orders the view models by the output's Id, so reading it before Initialize throws.
        /// </summary>
        public uint OrderKey => Output.Id;

        public override string Title => Output.DisplayName;

        public event System.Action Reorder;

        /// <summary>
        /// Builds the static part of each group from the current device. It adds one input-state
        /// combo per wired-input slot, then removes the activation conditions that the device's
        /// support flags rule out.
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>()
            {
                _reactionTime
            };
            AdvancedSettingsGroup.Items = new List<ListItemModel>()
            {
                _timeOfOutputActivation
            };
            _inputsStates = new List<ListItemModel>();
            // Makes one combo per slot index, from 0 to WiredInputs - 1. _inputsStates therefore
            // stays indexed by slot even when a slot has no configured input. UpdateInputsStates
            // depends on that through ElementAtOrDefault(i).
            for (int i = 0; i < _context.CurrentContext.Counts.WiredInputs; i++)
            {
                // Finds the configured input whose Id equals the slot. When there is none, the
                // combo gets empty text and null ExtraData, and takes the slot index as its Id.
                var input = _context.ObservableDevice.WiredInputs.FirstOrDefault(input => input.Id == i);
                var inputName = input == null ? string.Empty : ((_context.CurrentContext as IInputFormattingDevice).FormatInputName(input));
                _inputsStates.Add(new ComboBoxListItemModel
                {
                    Text = inputName,
                    IsVisible = false,
                    ComboBoxItems = System.Enum.GetValues(typeof(ActiveOutputByInputStates)).Cast<object>().ToList(),
                    ExtraData = input,
                    Id = input?.Id ?? i
                });
            }
            // Only combos that belong to a real input become children of the state-transitions
            // checkbox, sorted by input Id. Empty slots stay in _inputsStates but are never shown.
            _isDepententOnStateTransitions.Items = new List<ListItemModel>(_inputsStates.Where(input => input.ExtraData != null).OrderBy(input => input.Id));
            AdditionalActivationConditionsGroup.Items = new List<ListItemModel>()
            {
                _isWhenMobileNetworkWatchdog,
                _isWhenMobileDataWatchdog,
                _isWhenWifiDataWatchdog,
                _isWhenEthernetWatchdog,
                _isNoConnectionToServer,
                _isNoGsmSignal,
                _isNoWifiSignal,
                _isWhenIncomingCallDetectedFromNumber,
                _isDepententOnStateTransitions
            };
            // Reads the support flags straight from the context, because the Support property is
            // only set later, in Initialize.
            if (!_context.CurrentContext.Properties.Support.Ethernet)
            {
                AdditionalActivationConditionsGroup.Items.Remove(_isWhenEthernetWatchdog);
            }
            // NoGsm devices drop every mobile-network and call-based condition. All other devices
            // drop the Wi-Fi ones instead, so each device type shows only one of the two sets.
            if (_context.CurrentContext.Properties.Support.NoGsm)
            {
                AdditionalActivationConditionsGroup.Items.Remove(_isWhenMobileNetworkWatchdog);
                AdditionalActivationConditionsGroup.Items.Remove(_isWhenMobileDataWatchdog);
                AdditionalActivationConditionsGroup.Items.Remove(_isNoGsmSignal);
                AdditionalActivationConditionsGroup.Items.Remove(_isWhenIncomingCallDetectedFromNumber);
            }
            else
            {
                AdditionalActivationConditionsGroup.Items.Remove(_isWhenWifiDataWatchdog);
                AdditionalActivationConditionsGroup.Items.Remove(_isNoWifiSignal);
            }
        }

        /// <summary>
        /// Only the general, activation-conditions and advanced groups are offered to the search.
        /// Each match is labelled with the output's display name.
        /// </summary>
        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
            SearchAssistant.AddGroup(sender, _additionalActivationConditionsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
            SearchAssistant.AddGroup(sender, _advancedSettingsGroup, searchedElementGroup, message.SearchText, Output.DisplayName, this);
        }

        /// <summary>
        /// Runs each time the view is shown, so values that can change outside this output are
        /// reloaded.
        /// </summary>
        public override void ViewAppearing()
        {
            base.ViewAppearing();
            var config = _context.CurrentContext.Config;
            // The time of output activation is a single device-wide parameter, not stored per
            // output. It is stored in tens of milliseconds and converted to milliseconds for the
            // selector.
            var timeOfOutputActivation = _memoryMapService.GetParam<TransmitterTimeOfOutputActivation>(config).Value;
            _timeOfOutputActivation.LoadValueFrom(Converters.TenMilisecondsToMiliseconds(timeOfOutputActivation), true);
            UpdateInputsStates();
            // Expects the events group to have at least one expander, built by Initialize.
            // Items[0] would throw on an empty group.
            if (_context.CurrentContext.Properties.Support.BidirectionalIO)
            {
                foreach (var item in _eventsControlGroup.Items[0].Items)
                {
                    UpdateInputOutputVisibility(item);
                }
            }
        }

        /// <summary>
        /// Resynchronises the input-state combos with the current inputs while keeping the user's
        /// selections. It first saves the current selections, then rebuilds each combo's text,
        /// data, visibility and callback slot by slot, and finally rebuilds the checkbox's
        /// children.
        /// </summary>
        private void UpdateInputsStates()
        {
            Dictionary<int, ActiveOutputByInputStates> inputsActiveOutputStates = new ();
            for (int i = 0; i < _context.CurrentContext.Counts.WiredInputs; i++)
            {
                inputsActiveOutputStates.Add(i, 0);
                // Pads Output.ActiveOutputByInputStates with zeros until it has one entry per
                // wired input. Later writes at an input Id below WiredInputs then stay in range.
                // For example, with 4 inputs and 2 stored states, two zeros are added.
                if (Output.ActiveOutputByInputStates.Count < (i + 1))
                {
                    Output.ActiveOutputByInputStates.Add(0);
                }
            }
            // Takes the current selection of every combo that still has an input and stores it
            // under that input's Id. This overrides the 0 default, and it adds the key when the Id
            // lies outside the slot range.
            foreach (var input in _inputsStates.Where(s => s.ExtraData != null).Select(c => c as ComboBoxListItemModel))
            {
                var inputState = (ActiveOutputByInputStates)input.SelectedItemObservable;
                int inputId = input.ExtraData is IInput i ? i.Id : -1;
                if (inputId != -1)
                {
                    if (inputsActiveOutputStates.ContainsKey(inputId))
                    {
                        inputsActiveOutputStates[inputId] = inputState;
                    }
                    else
                    {
                        inputsActiveOutputStates.Add(inputId, inputState);
                    }
                }
            }
            for (int i = 0; i < _context.CurrentContext.Counts.WiredInputs; i++)
            {
                // Re-resolves the input for each slot, because inputs may have been added or
                // removed since the combos were built.
                var input = _inputsStates.ElementAtOrDefault(i) as ComboBoxListItemModel;
                if (input != null)
                {
                    var inputConfig = _context.ObservableDevice.WiredInputs.FirstOrDefault(input => input.Id == i);
                    var inputName = inputConfig == null ? string.Empty : ((_context.CurrentContext as IInputFormattingDevice).FormatInputName(inputConfig));

                    input.Text = inputName;
                    input.ExtraData = inputConfig;
                    // A combo is visible only while state-transitions is checked and its slot has
                    // a configured input.
                    input.IsVisible = _isDepententOnStateTransitions.CheckedObservable && inputConfig != null;
                    input.Id = inputConfig?.Id ?? i;
                    input.SelectedItem = inputsActiveOutputStates[i];
                    // Assigning the callback, instead of adding to it, leaves each combo with one
                    // handler no matter how often this method runs.
                    input.ChangeStateActionWithCaller = new System.Action<ListItemModel>(sender =>
                    {
                        // Ignores selection changes while Initialize is setting the combos, so
                        // loading does not write back into Output.
                        if (_isInitializing)
                        {
                            return;
                        }
                        // Writes the chosen state under the input's Id. A combo with no input
                        // resets its slot, found through its Id, which was set to the slot index.
                        if (sender.ExtraData is IInput input)
                        {
                            var inputState = (ActiveOutputByInputStates)((sender as ComboBoxListItemModel).SelectedItemObservable);
                            Output.ActiveOutputByInputStates[input.Id] = inputState;
                        }
                        else
                        {
                            Output.ActiveOutputByInputStates[sender.Id] = 0;
                        }
                    });
                }
            }
            // Rebuilt because ExtraData and Id may have changed above, so the set of shown
            // children and their order may differ.
            _isDepententOnStateTransitions.Items = new List<ListItemModel>(_inputsStates.Where(input => input.ExtraData != null).OrderBy(input => input.Id));
        }

        #endregion

        #region Private

        /// <summary>
        /// True only while Initialize runs. Only the input-state callbacks check it.
        /// </summary>
        private bool _isInitializing;
        private GroupListItemModel _generalOptionsGroup;
        private GroupListItemModel _additionalActivationConditionsGroup;
        private readonly ComboBoxTimeItemModel _reactionTime;
        private readonly CheckableListItemModel _isWhenMobileNetworkWatchdog;
        private readonly CheckableListItemModel _isWhenMobileDataWatchdog;
        private readonly CheckableListItemModel _isWhenEthernetWatchdog;
        private readonly CheckableListItemModel _isWhenWifiDataWatchdog;
        private readonly CheckableListItemModel _isNoConnectionToServer;
        private readonly CheckableListItemModel _isNoGsmSignal;
        private readonly CheckableListItemModel _isNoWifiSignal;
        private readonly CheckableListItemModel _isWhenIncomingCallDetectedFromNumber;
        /// <summary>
        /// One entry per phone-number slot, added in Initialize. Their values are copied into
        /// Output.ActivatePhoneNumbers whenever the incoming-call condition is applied.
        /// </summary>
        private readonly IList<PhoneNumberListItemModel> _incomingPhoneNumbers;
        private readonly CheckableListItemModel _isDepententOnStateTransitions;
        /// <summary>
        /// Every slot's input-state combo, in slot order, including the slots without an input.
        /// </summary>
        private IList<ListItemModel> _inputsStates;

        /// <summary>
        /// Wires each item to its Output property. Most callbacks only update Output, and the
        /// memory map is written later in UpdateContext. The time of output activation is the
        /// exception and is written to the memory map at once.
        /// </summary>
        private void AddActions()
        {
            _isWhenMobileNetworkWatchdog.ChangeStateAction = () =>
            {
                Output.ActivateWhenMobileNetworkWatchdog = _isWhenMobileNetworkWatchdog.Checked;
            };
            _isWhenMobileDataWatchdog.ChangeStateAction = () =>
            {
                Output.ActivateWhenMobileDataWatchdog = _isWhenMobileDataWatchdog.Checked;
            };
            _isWhenEthernetWatchdog.ChangeStateAction = () =>
            {
                Output.ActivateWhenEthernetWatchdog = _isWhenEthernetWatchdog.Checked;
            };
            _isWhenWifiDataWatchdog.ChangeStateAction = () =>
            {
                Output.ActivateWhenWifiDataWatchdog = _isWhenWifiDataWatchdog.Checked;
            };
            _isNoGsmSignal.ChangeStateAction = () =>
            {
                Output.ActivateWhenNoGsmSignal = _isNoGsmSignal.Checked;
            };
            _isNoWifiSignal.ChangeStateAction = () =>
            {
                Output.ActivateWhenNoWifiSignal = _isNoWifiSignal.Checked;
            };
            _isNoConnectionToServer.ChangeStateAction = () =>
            {
                Output.ActivateWhenNoConnectionToServer = _isNoConnectionToServer.Checked;
            };
            _reactionTime.ChangeStateAction = () =>
            {
                // When the selected element's integer value is -253, the reaction time becomes 0.
                // Otherwise it is the selected value in milliseconds, converted to tens of
                // milliseconds.
                Output.ReactionTime = (int)(TimeElement)_reactionTime.SelectedItem == -253 ? 0 : (uint)Converters.MilisecondsToTenMiliseconds(_reactionTime.SelectedValueInCustomValueType.Value);
            };
            _isWhenIncomingCallDetectedFromNumber.ChangeStateAction = () =>
            {
                // When unchecked, the output gets an empty list. When checked, it gets every
                // slot's current value in slot order, including empty ones.
                Output.ActivatePhoneNumbers = _isWhenIncomingCallDetectedFromNumber.Checked
                ? _incomingPhoneNumbers.Select(phoneNumber => phoneNumber.Value).ToList()
                : new List<string>();
            };
            _timeOfOutputActivation.ChangeStateAction = () =>
            {
                // Reads, changes and writes the device-wide parameter straight away. The value is
                // stored in tens of milliseconds, like the load in ViewAppearing.
                var config = _context.CurrentContext.Config;
                var timeOfOutputActivation = _memoryMapService.GetParam<TransmitterTimeOfOutputActivation>(config);
                timeOfOutputActivation.Value = (uint)Converters.MilisecondsToTenMiliseconds(_timeOfOutputActivation.SelectedValueInCustomValueType.Value);
                _memoryMapService.SetParam(config, timeOfOutputActivation);
            };
        }

        /// <summary>
        /// Writes this output's settings into the config of the given device. The order is: the
        /// reaction time in the per-output list, the phone numbers in Output, the watchdog bits,
        /// the input-dependency bit fields, and finally the event-control actions.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            var outputsReactionTimes = _memoryMapService.GetDtaParam<TransmitterOutputsReactionTime>(config, false);
            // Pads the per-output reaction-time list so that index Output.Id exists. With
            // Output.Id = 3 and one stored value, three zeros are appended before the write.
            while (outputsReactionTimes.Values.Count <= Output.Id)
            {
                outputsReactionTimes.Values.Add(0);
            }
            outputsReactionTimes.Values[Output.Id] = Output.ReactionTime;
            _memoryMapService.SetDtaParam(config, outputsReactionTimes);
            // Computed again here, so the phone numbers are current even when no checkbox change
            // has fired since the values were edited.
            Output.ActivatePhoneNumbers = _isWhenIncomingCallDetectedFromNumber.Checked
                ? _incomingPhoneNumbers.Select(phoneNumber => phoneNumber.Value).ToList()
                : new List<string>();
            // The watchdog parameters are read by index: 0 is mobile network, 1 is mobile data, 2
            // is Ethernet and 3 is Wi-Fi data. Each one holds per-output activate and
            // immediately-activate flags.
            var transmitterWatchdogOptionsEthernet = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 2);
            var transmitterWatchdogOptionsMobileData = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 1);
            var transmitterWatchdogOptionsMobileNetwork = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 0);
            var transmitterWatchdogOptionsWifiData = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, 3);
            // Uses the Support set in Initialize. On NoGsm devices the data-watchdog flag and the
            // no-server-connection flag go into the Wi-Fi data parameter, and on others into the
            // mobile-data one.
            if (Support.NoGsm)
            {
                transmitterWatchdogOptionsWifiData.SetActivateOutput(Output.Id, Output.ActivateWhenWifiDataWatchdog);
                transmitterWatchdogOptionsWifiData.SetImmediatelyActivateOutput(Output.Id, Output.ActivateWhenNoConnectionToServer);
            }
            else
            {
                transmitterWatchdogOptionsMobileData.SetActivateOutput(Output.Id, Output.ActivateWhenMobileDataWatchdog);
                transmitterWatchdogOptionsMobileData.SetImmediatelyActivateOutput(Output.Id, Output.ActivateWhenNoConnectionToServer);
            }
            transmitterWatchdogOptionsEthernet.SetActivateOutput(Output.Id, Output.ActivateWhenEthernetWatchdog);
            transmitterWatchdogOptionsMobileNetwork.SetActivateOutput(Output.Id, Output.ActivateWhenMobileNetworkWatchdog);
            // The mobile-network parameter's immediate flag holds the no-Wi-Fi-signal condition on
            // NoGsm devices and the no-GSM-signal condition otherwise.
            transmitterWatchdogOptionsMobileNetwork.SetImmediatelyActivateOutput(Output.Id, Support.NoGsm
                ? Output.ActivateWhenNoWifiSignal
                : Output.ActivateWhenNoGsmSignal);
            _memoryMapService.SetParam(config, transmitterWatchdogOptionsEthernet);
            // Only one of the Wi-Fi and mobile-data parameters is written back, the one changed
            // above.
            _memoryMapService.SetParam(config, Support.NoGsm ? transmitterWatchdogOptionsWifiData : transmitterWatchdogOptionsMobileData);
            _memoryMapService.SetParam(config, transmitterWatchdogOptionsMobileNetwork);
            UpdateContextActivateWhenNetwork(config);
            UpdateContextEventControlGroups(config);
        }

        /// <summary>
        /// Packs Output.ActiveOutputByInputStates into two per-output bit masks, one for "network
        /// available" and one for "network not available", in which each input owns one bit.
        /// </summary>
        private void UpdateContextActivateWhenNetwork(GaltaLio.Domain.MemoryMap.Config config)
        {
            var activationOutputByInputAndNetworkAvailable = _memoryMapService.GetDtaParam<TransmitterActiveOutputByInputAndNetworkAvailable>(config, false);
            var activationOutputByInputAndNetworkNotAvailable = _memoryMapService.GetDtaParam<TransmitterActivationOutputByInputAndNetworkNotAvailable>(config, false);
            // The base bit is 0x1 on devices with a tamper input and 0x2 on others. Without a
            // tamper input, input i therefore sits at bit i + 1.
            var bitField = Support.TamperInput ? 0x1 : 0x2;
            if (Support.BidirectionalIO)
            {
                // Resynchronises the combos first, which also pads the state list to the
                // wired-input count, so that the loop below covers every input.
                UpdateInputsStates();
            }
            // Pads both mask lists so index Output.Id exists before it is read.
            while (activationOutputByInputAndNetworkAvailable.Values.Count <= Output.Id)
            {
                activationOutputByInputAndNetworkAvailable.Values.Add(0);
            }
            while (activationOutputByInputAndNetworkNotAvailable.Values.Count <= Output.Id)
            {
                activationOutputByInputAndNetworkNotAvailable.Values.Add(0);
            }
            for (int i = 0; i < Output.ActiveOutputByInputStates.Count; i++)
            {
                // With a tamper input, each input moves up one bit and the last input wraps to bit
                // 0. With 4 inputs, i = 0, 1, 2, 3 go to positions 1, 2, 3, 0. Without a tamper
                // input, the position is i, and the 0x2 base shifts it, so i = 2 gives the mask
                // 0x8.
                int position = Support.TamperInput ? i + 1 == _context.CurrentContext.Counts.WiredInputs ? 0 : i + 1 : i;
                // Always sets the bit in both masks. WhenNetworkAvailable sets it only in the
                // first mask and WhenNoNetwork only in the second. Any other state clears the bit
                // in both. The shift binds tighter than | and &, so only the one bit changes.
                var active = Output.ActiveOutputByInputStates[i] == ActiveOutputByInputStates.WhenNetworkAvailable || Output.ActiveOutputByInputStates[i] == ActiveOutputByInputStates.Always
                    ? activationOutputByInputAndNetworkAvailable.Values[Output.Id] | bitField << position
                    : activationOutputByInputAndNetworkAvailable.Values[Output.Id] & ~(bitField << position);
                var notActive = Output.ActiveOutputByInputStates[i] == ActiveOutputByInputStates.WhenNoNetwork || Output.ActiveOutputByInputStates[i] == ActiveOutputByInputStates.Always
                    ? activationOutputByInputAndNetworkNotAvailable.Values[Output.Id] | bitField << position
                    : activationOutputByInputAndNetworkNotAvailable.Values[Output.Id] & ~(bitField << position);
                activationOutputByInputAndNetworkAvailable.Values[Output.Id] = (uint)active;
                activationOutputByInputAndNetworkNotAvailable.Values[Output.Id] = (uint)notActive;
            }
            _memoryMapService.SetDtaParam(config, activationOutputByInputAndNetworkAvailable);
            _memoryMapService.SetDtaParam(config, activationOutputByInputAndNetworkNotAvailable);
        }

        /// <summary>
        /// Walks every monitoring-event group of the transmitter and copies each event combo's
        /// selected action into this output's column of the advanced-control table. It then writes
        /// the table and the event list back.
        /// </summary>
        private void UpdateContextEventControlGroups(GaltaLio.Domain.MemoryMap.Config config)
        {
            var monitoringEventGroups = _context.TransmitterObservableDevice.MonitoringEventGroups;
            var outputsAdvancedControl = _memoryMapService.GetDtaParam<TransmitterOutputsAdvancedControl>(config, false);
            var eventList = _memoryMapService.GetDtaParam<TransmitterEventList>(config, false);
            foreach (var group in monitoringEventGroups)
            {
                UpdateContextEventControlGroup(group, eventList.Events, outputsAdvancedControl.Events);
            }
            _memoryMapService.SetDtaParam(config, outputsAdvancedControl);
            _memoryMapService.SetDtaParam(config, eventList);
        }

        /// <summary>
        /// For each event in the group that has a combo, the table row is the event's position in
        /// the device event list. Subgroups are handled recursively with the same lists.
        /// </summary>
        private void UpdateContextEventControlGroup(MonitoringEventGroupModel eventGroup, IList<MonitoringEventBase> events, IList<TransmitterOutputsAdvancedControl.OutputsAdvancedControl> outputsAdvancedControls)
        {
            foreach (var monitoringEvent in eventGroup.MonitoringEvents)
            {
                var index = events.IndexOf(monitoringEvent.DeviceEvent);
                var comboboxItem = GetComboboxListItem(monitoringEvent.DeviceEvent);
                if (comboboxItem != null)
                {
                    // Uses the existing row when the event's index falls inside the table, padding
                    // its Outputs so that Output.Id exists.
                    if (index >= 0 && index < outputsAdvancedControls.Count)
                    {
                        while (outputsAdvancedControls[index].Outputs.Count <= Output.Id)
                        {
                            outputsAdvancedControls[index].Outputs.Add(0);
                        }
                        outputsAdvancedControls[index].Outputs[Output.Id] = (AdvancedOutputControlAction)comboboxItem.SelectedItem;
                    }
                    else
                    {
                        // When the event has no row yet, this appends a new row with WiredOutputs
                        // + 1 zero entries. With 2 wired outputs that gives 3 entries, so the
                        // write below needs Output.Id <= WiredOutputs.
                        var newControl = new TransmitterOutputsAdvancedControl.OutputsAdvancedControl();
                        for (int i = 0; i <= _context.CurrentContext.Counts.WiredOutputs; i++)
                        {
                            newControl.Outputs.Add(0);
                        }
                        newControl.Outputs[Output.Id] = (AdvancedOutputControlAction)comboboxItem.SelectedItem;
                        outputsAdvancedControls.Add(newControl);
                    }
                }
            }
            foreach (var subgroup in eventGroup.SubGroups)
            {
                UpdateContextEventControlGroup(subgroup, events, outputsAdvancedControls);
            }
        }

        /// <summary>
        /// Searches the top-level expanders of the events group, depth first, for the combo bound
        /// to the given event. The first match wins, and null means the event has no combo.
        /// </summary>
        private ComboBoxListItemModel GetComboboxListItem(MonitoringEventBase e)
        {
            foreach (var item in _eventsControlGroup.Items)
            {
                if (item is GroupExpanderListItemModel groupExpanderItem)
                {
                    var comboboxItem = GetComboboxListItem(groupExpanderItem, e);
                    if (comboboxItem != null)
                    {
                        return comboboxItem;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Recurses into nested expanders before looking at later siblings. A combo matches when
        /// its ExtraData equals the event.
        /// </summary>
        private ComboBoxListItemModel GetComboboxListItem(GroupExpanderListItemModel groupItem, MonitoringEventBase e)
        {
            foreach (var item in groupItem.Items)
            {
                if (item is GroupExpanderListItemModel subgroup)
                {
                    var comboboxItem = GetComboboxListItem(subgroup, e);
                    if (comboboxItem == null)
                    {
                        continue;
                    }
                    else
                    {
                        return comboboxItem;
                    }
                }
                else if (item is ComboBoxListItemModel comboboxItem && comboboxItem.ExtraData.Equals(e))
                {
                    return comboboxItem;
                }
            }
            return null;
        }

        #endregion

        #region Initialize

        private readonly List<ComboBoxListItemModel> _comboBoxesWithActions;
        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;
        protected MonitoringHelper _monitoringHelper;
        private int _firstBidirectionalIndex;
        private readonly ComboBoxTimeItemModel _timeOfOutputActivation;
        private GroupListItemModel _advancedSettingsGroup;
        private GroupListItemModel _eventsControlGroup;
        private WiredOutputTransmitterObservable _output;

        /// <summary>
        /// Set in the constructor and fixed to the WiredOutput group.
        /// </summary>
        public GaltaLio.Models.ModelGroup Group { get; set; }

        /// <summary>
        /// Copied from the current context in Initialize. UpdateContext and
        /// UpdateContextActivateWhenNetwork read it, so they need Initialize to have run.
        /// </summary>
        public DeviceSupportedProperties Support { get; set; }

        /// <summary>
        /// Loads one output into the prepared items. A null output is ignored and changes nothing.
        /// _isInitializing is set for the whole load and cleared at the end, so the input-state
        /// callbacks do not fire back into Output.
        /// </summary>
        public void Initialize(WiredOutputTransmitterObservable output)
        {
            if (output == null)
            {
                return;
            }
            _isInitializing = true;
            var config = _context.CurrentContext.Config;
            _monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
            Output = output;
            Support = _context.CurrentContext.Properties.Support;
            _firstBidirectionalIndex = 0;
            // General Options, Additional Activation Conditions Groups
            _reactionTime.LoadValueFrom(Converters.TenMilisecondsToMiliseconds(output.ReactionTime), true);
            _isWhenMobileDataWatchdog.Checked = output.ActivateWhenMobileDataWatchdog;
            _isWhenMobileNetworkWatchdog.Checked = output.ActivateWhenMobileNetworkWatchdog;
            _isWhenEthernetWatchdog.Checked = output.ActivateWhenEthernetWatchdog;
            _isWhenWifiDataWatchdog.Checked = output.ActivateWhenWifiDataWatchdog;
            _isNoGsmSignal.Checked = output.ActivateWhenNoGsmSignal;
            _isNoWifiSignal.Checked = output.ActivateWhenNoWifiSignal;
            _isNoConnectionToServer.Checked = output.ActivateWhenNoConnectionToServer;
            // Adds one phone-number item per slot to the shared list. The labels are numbered from
            // 1 when there is more than one slot. Stored numbers are loaded only when the output
            // has active phone numbers, and then the list must have at least that many entries.
            for (int i = 0; i < _context.CurrentContext.Counts.WiredOutputPhoneNumbers; i++)
            {
                // Copies the loop counter, so each callback writes its own slot instead of the
                // counter's final value.
                var currentIndex = i;
                _incomingPhoneNumbers.Add(new PhoneNumberListItemModel(15)
                {
                    Text = _context.CurrentContext.Counts.WiredOutputPhoneNumbers > 1 ? $"{Resource.PhoneNumber} ({i + 1})" : Resource.PhoneNumber,
                    ErrorMessage = Resource.InvalidDataFormat,
                    IsVisible = false,
                    Value = Output.IsActivePhoneNumber ? Output.ActivatePhoneNumbers[i] : string.Empty,
                    ChangeStateAction = () =>
                    {
                        Output.ActivatePhoneNumbers[currentIndex] = _incomingPhoneNumbers[currentIndex].Value;
                    }
                });
            }
            _isWhenIncomingCallDetectedFromNumber.Items = new List<ListItemModel>(_incomingPhoneNumbers);
            _isWhenIncomingCallDetectedFromNumber.Checked = Output.IsActivePhoneNumber;
            // State-transitions starts checked when any input has a nonzero state. Only then are
            // the combos set from the stored states, and each one is matched by Id, which equals
            // the input Id or the slot index.
            _isDepententOnStateTransitions.Checked = output.ActiveOutputByInputStates.Any(e => e != 0);
            if (_isDepententOnStateTransitions.Checked)
            {
                for (int i = 0; i < output.ActiveOutputByInputStates.Count; i++)
                {
                    var input = _inputsStates.FirstOrDefault(input => input.Id == i) as ComboBoxListItemModel;
                    if (input != null)
                    {
                        input.SelectedItem = input.ComboBoxItems.SingleOrDefault(e => (ActiveOutputByInputStates)e == output.ActiveOutputByInputStates[i]);
                    }
                }
            }

            var outputsAdvancedControl = _memoryMapService.GetDtaParam<TransmitterOutputsAdvancedControl>(config, false);
            var events = _memoryMapService.GetDtaParam<TransmitterEventList>(config, false);
            // Cleared before the tree is rebuilt, so it holds only the combos created in this
            // call.
            _comboBoxesWithActions.Clear();

            // Event Control Group
            InitializeEventControlGroups(events.Events, outputsAdvancedControl.Events);
            // Refreshes each parent expander's summary for every combo that starts with an action.
            // Combos left at DoNothing need no refresh.
            foreach (var comboBoxItem in _comboBoxesWithActions)
            {
                UpdateParentExtraInfo(comboBoxItem);
            }

            _isInitializing = false;
        }

        /// <summary>
        /// Builds one expander per top-level monitoring-event group under the events group. The
        /// stored advanced-control table provides each combo's starting value.
        /// </summary>
        private void InitializeEventControlGroups(IList<MonitoringEventBase> events, IList<TransmitterOutputsAdvancedControl.OutputsAdvancedControl> outputsAdvancedControl)
        {
            foreach (var eventGroup in _context.TransmitterObservableDevice.MonitoringEventGroups)
            {
                InitializeEventControlGroup(_eventsControlGroup, eventGroup, events, outputsAdvancedControl);
            }
        }

        /// <summary>
        /// Builds an expander for one event group, adds a combo for each eligible event and
        /// recurses into its subgroups. The expander is attached to its parent only when it ends up
        /// with at least one item.
        /// </summary>
        private void InitializeEventControlGroup(ListItemModel mainGroup, MonitoringEventGroupModel eventGroup, IList<MonitoringEventBase> events, IList<TransmitterOutputsAdvancedControl.OutputsAdvancedControl> outputsAdvancedControl)
        {
            var groupExpander = new GroupExpanderListItemModel()
            {
                Text = eventGroup.Name,
                IsVisible = true,
                IsVisibleExpanded = true,
                Info = eventGroup.Description,
                Parent = mainGroup,
            };
            foreach (var monitoringEvent in eventGroup.MonitoringEvents)
            {
                var deviceEvent = events.FirstOrDefault(e => e.Equals(monitoringEvent.DeviceEvent));
                // Events that are not TransmitterMonitoringEventModel always get a combo.
                // Transmitter events get one only when they are output-control events.
                if (monitoringEvent is not TransmitterMonitoringEventModel transmitterMonitoringEvent || transmitterMonitoringEvent.IsOutputControlEvent)
                {
                    var index = events.IndexOf(deviceEvent);
                    // Falls back to DoNothing when the event is missing from the device list, has
                    // no table row, or its row has no entry for this output yet.
                    var monitoringEnum = deviceEvent == null || index >= outputsAdvancedControl.Count || Output.Id >= outputsAdvancedControl[index].Outputs.Count
                        ? AdvancedOutputControlAction.DoNothing
                        : outputsAdvancedControl[index].Outputs[Output.Id];
                    var eventName = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out var visible);
                    var comboBox = new ComboBoxListItemModel
                    {
                        Text = eventName,
                        ComboBoxItems = System.Enum.GetValues(typeof(AdvancedOutputControlAction)).Cast<object>().ToList(),
                        SelectedItem = monitoringEnum,
                        IsVisible = visible,
                        IsVisibleExpanded = visible,
                        ExtraData = monitoringEvent.DeviceEvent,
                        Parent = groupExpander,
                    };
                    // The handler is attached after SelectedItem is set, so the initial value does
                    // not raise it. Later changes refresh the parent expander's summary.
                    comboBox.ChangeStateActionWithCaller += UpdateParentExtraInfo;
                    groupExpander.Items.Add(comboBox);
                    if (monitoringEnum != AdvancedOutputControlAction.DoNothing)
                    {
                        _comboBoxesWithActions.Add(comboBox);
                    }
                }
            }
            foreach (var subGroup in eventGroup.SubGroups)
            {
                InitializeEventControlGroup(groupExpander, subGroup, events, outputsAdvancedControl);
            }
            // Counts nested expanders as items, so a group that holds only non-empty subgroups is
            // still shown.
            if (groupExpander.Items.Count > 0)
            {
                mainGroup.Items.Add(groupExpander);
            }
        }

        /// <summary>
        /// The predicate passed along treats a combo as active when its current selection is not
        /// DoNothing.
        /// </summary>
        private void UpdateParentExtraInfo(ListItemModel sender)
        {
            WindowHelper.Expander.UpdateParentExtraInfo(sender, comboBox => (AdvancedOutputControlAction)comboBox.SelectedItemObservable != AdvancedOutputControlAction.DoNothing);
        }

        /// <summary>
        /// Removes this view model's output from the device's wired-output collection.
        /// </summary>
        public void ContextDispose()
        {
            _context.ObservableDevice.WiredOutputs.Remove(Output);
        }

        #endregion

        #region Helpers

        /// <summary>
        /// Refreshes the name and visibility of every event combo under an expander, recursing into
        /// nested expanders. Only events found in the direct subgroups of the first monitoring
        /// group are matched.
        /// </summary>
        private void UpdateInputOutputVisibility(ListItemModel item)
        {
            List<TransmitterMonitoringEventModel> availableEvents = new ();
            // Collects the transmitter events from each direct subgroup of the first group. Events
            // in deeper subgroups are not included.
            foreach (var group in _context.TransmitterObservableDevice.MonitoringEventGroups[0].SubGroups)
            {
                availableEvents = availableEvents.Concat(group.MonitoringEvents.OfType<TransmitterMonitoringEventModel>()).ToList();
            }

            foreach (var child in item.Items)
            {
                if (child is ComboBoxListItemModel comboBox)
                {
                    if (comboBox.ExtraData is MonitoringEventBase baseEvent)
                    {
                        var monitoringEvent = availableEvents.FirstOrDefault(e => e.DeviceEvent == baseEvent);
                        var eventName = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out var visible);
                        child.Text = eventName;
                        child.IsVisible = child.IsVisibleExpanded = visible;
                        // Resets a combo that is now hidden to its first choice, so a hidden event
                        // keeps no selected action.
                        if (!visible && comboBox.SelectedIndex > 0)
                        {
                            comboBox.SelectedItem = comboBox.ComboBoxItems.First();
                        }
                    }
                }
                else if (child is GroupExpanderListItemModel groupExpander)
                {
                    UpdateInputOutputVisibility(child);
                }
            }
        }

        /// <summary>
        /// Collects, depth first, every combo under an item whose ExtraData is a monitoring event,
        /// including those inside nested expanders.
        /// </summary>
        private IList<ComboBoxListItemModel> GetAllInputEventComboBoxes(ListItemModel item)
        {
            var combos = new List<ComboBoxListItemModel>();
            foreach (var child in item.Items)
            {

                if (child is ComboBoxListItemModel combo)
                {
                    if (combo.ExtraData is MonitoringEventBase baseEvent)
                    {
                        combos.Add(combo);
                    }
                }
                else if (child is GroupExpanderListItemModel groupExpander)
                {
                    foreach (var comboBox in GetAllInputEventComboBoxes(child))
                    {
                        combos.Add(comboBox);
                    }
                }
            }
            return combos;
        }

        #endregion
    }
}
