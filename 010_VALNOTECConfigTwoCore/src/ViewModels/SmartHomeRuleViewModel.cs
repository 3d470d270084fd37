/*
 * Edits a single smart-home rule: its name, a mixed list of triggers and a list of actions.
 * Initialize loads a stored rule. It wraps each action with its Z-Wave device, found by node, and
 * rebuilds triggers from the stored events by matching them against device triggers, time data and
 * smart-home monitoring events gathered from the device's event groups. The add, edit and remove
 * commands open dialogs through the navigation service, and collection-change handlers keep the
 * count headers current. UpdateContext turns the screen state back into a TclRule and appends it
 * to the observable configuration and, for a cpx device, to the domain device.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Actions.Types;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.Rules;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.ViewModels;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeRuleViewModel : BaseViewModel, ISmartHomeActionsHolder, 
        IContextUpdater, ISearchViewModel
    {
        private GroupListItemModel _generalOptionsGroup;
        private ObservableCollection<SmartHomeActionObservable> _actions;
        private readonly TextListItemModel _name;
        /// <summary>
        /// Flat list of every smart-home cpx monitoring event in the device's event groups, rebuilt
        /// on each Initialize. Stored CpxEvent and ZoneEvent triggers are resolved against it.
        /// </summary>
        private readonly List<MonitoringEventModelBase> _smartHomeMonitoringEvents;
        protected MonitoringHelper _monitoringHelper;
        /// <summary>
        /// Holds items of different kinds: TclEvent instances (CpxEvent, ZoneEvent),
        /// SmartHomeTriggerObservable and SmartHomeTimeTriggerObservable. Search and ToTclRule tell
        /// them apart by type tests.
        /// </summary>
        private ObservableCollection<object> _triggers;
        private int _selectedTriggerIndex;
        private SmartHomeRuleObservable _rule;
        private readonly IDataContext _context;
        private readonly ISmartHomeService _smartHomeService;

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public ObservableCollection<SmartHomeActionObservable> Actions
        {
            get => _actions;
            set => SetProperty(ref _actions, value);
        }

        public ObservableCollection<object> Triggers
        {
            get => _triggers;
            set => SetProperty(ref _triggers, value);
        }

        public int SelectedTriggerIndex
        {
            get => _selectedTriggerIndex;
            set => SetProperty(ref _selectedTriggerIndex, value);
        }

        public SmartHomeRuleObservable Rule
        {
            get => _rule;
            set => SetProperty(ref _rule, value);
        }

        public override string Title => Rule.DisplayName;

        /// <summary>
        /// Shows the current count against the per-model limit. For example, 2 triggers with a
        /// limit of 5 give the triggers label followed by "2/5". It only refreshes through the
        /// CollectionChanged handler set up in InitializeCollections.
        /// </summary>
        public string TriggersHeaderText => $"{Resource.Triggers}  {Triggers.Count}/{_context.CurrentContext.Counts.SmartHomeTriggersPerModel}";
        public string ActionsHeaderText =>
            $"{Resource.ActionsExecution}  {Actions.Count}/{_context.CurrentContext.Counts.SmartHomeActionsPerModel}";

        public SmartHomeRuleViewModel(IDataContext context, ISmartHomeService smartHomeService)
        {
            _generalOptionsGroup = new GroupListItemModel { Text = Resource.Details };
            _name = new TextListItemModel(31)
            {
                Text = Resource.Name,
                Hint = Resource.EnterName
            };
            _smartHomeMonitoringEvents = new List<MonitoringEventModelBase>();
            _monitoringHelper = new MonitoringHelper(context.ObservableDevice);
            _smartHomeService = smartHomeService;
            _context = context;

            // The order matters. The groups and collections must exist before Initialize, because
            // Initialize writes to _name, Triggers and Actions.
            InitializeGroups();
            InitializeCollections();
            AddActions();

            // Starts from an empty rule. A caller with a stored rule calls Initialize again, which
            // replaces Rule and rebuilds the triggers.
            Rule = new SmartHomeRuleObservable();
            Initialize(Rule);
        }

        private void InitializeCollections()
        {
            Actions = new ObservableCollection<SmartHomeActionObservable>();
            // Replacing the Actions or Triggers property with a new collection would not carry
            // this handler, so the header texts would stop updating.
            Actions.CollectionChanged += (s, e) =>
            {
                RaisePropertyChanged(() => Actions);
                RaisePropertyChanged(() => ActionsHeaderText);
            };

            Triggers = new ObservableCollection<object>();
            Triggers.CollectionChanged += (s, e) =>
            {
                RaisePropertyChanged(() => Triggers);
                RaisePropertyChanged(() => TriggersHeaderText);
            };
        }

        /// <summary>
        /// Closing is not done here. A callback that awaits CloseCommand travels inside the
        /// message, and whoever handles RemoveSmartHomeRuleMessage decides when to run it.
        /// </summary>
        public void Remove() => 
            _messenger.Publish(new RemoveSmartHomeRuleMessage(this, new Action(async () => await CloseCommand())));

        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            // Makes the Details group (the name item) searchable under the rule's Title, then adds
            // one entry per trigger and per action, labelled by category.
            SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, message.SearchText, Title, this);

            foreach (var trigger in Triggers)
            {
                if (trigger is TclEvent monitoringEvent)
                    SearchAssistant.AddSearchElement(sender, Resource.Triggers + " [" +
                                Resource.MonitoringCenter + "]",
                        monitoringEvent.Text, searchedElementGroup, message.SearchText, Rule.Name, this, trigger);
                if (trigger is SmartHomeTriggerObservable smartDeviceTrigger)
                    SearchAssistant.AddSearchElement(sender, Resource.Triggers + " [" +
                                Resource.SmartDevices + "]",
                        smartDeviceTrigger.Text + ": " + smartDeviceTrigger.DetailText, searchedElementGroup, message.SearchText, Rule.Name, this, 
                        trigger);
                if (trigger is SmartHomeTimeTriggerObservable timeTrigger)
                    SearchAssistant.AddSearchElement(sender, Resource.Triggers + " [" +
                                Resource.Timetables + "]",
                        timeTrigger.DaysText + " [" + timeTrigger.TimeText + "]", searchedElementGroup, message.SearchText, Rule.Name, this, trigger);
            }

            // Actions without a SmartDevice add no search entry. The label falls back to
            // DisplayName when the device's Name is null or empty.
            foreach (var action in Actions)
                if (action.SmartDevice != null)
                {
                    var name = string.IsNullOrEmpty(action.SmartDevice.Name) ? action.SmartDevice.DisplayName : action.SmartDevice.Name;
                    SearchAssistant.AddSearchElement(sender, Resource.Actions + " [" + name + "]",
                        action.Action.GetActionText(), searchedElementGroup, message.SearchText, Rule.Name, this, action);
                }
        }

        private void AddActions()
        {
            // Reads Rule when it runs, not when it is assigned, so edits to the name item always
            // go to whichever rule Initialize last set.
            _name.ChangeStateAction = () => { Rule.Name = _name.Value; };
        }

        private void InitializeGroups() => _generalOptionsGroup.Items = new List<ListItemModel> { _name };

        public void Initialize(SmartHomeRuleObservable rule)
        {
            Rule = rule;
            // The stored name fills both the value and the hint of the name field.
            _name.Value = rule.Name;
            _name.Hint = rule.Name;
            CreateMonitoringEventsCollection();
            // InitializeActions appends to Actions without clearing it first, while
            // InitializeTriggers clears Triggers before filling it.
            InitializeActions(rule);
            InitializeTriggers(rule);
        }

        private void CreateMonitoringEventsCollection()
        {
            _smartHomeMonitoringEvents.Clear();

            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                _smartHomeMonitoringEvents.AddRange(AllSmartHomeEventsFromGroup(monitoringEventGroup));
            }
        }

        /// <summary>
        /// Walks the group tree depth first. Events from subgroups come before the group's own
        /// events. Only events flagged as smart-home events that are CpxMonitoringEventModel
        /// instances are kept.
        /// </summary>
        private IList<MonitoringEventModelBase> AllSmartHomeEventsFromGroup(MonitoringEventGroupModel monitoringEventGroup)
        {
            var monitoringEvents = new List<MonitoringEventModelBase>();

            foreach (var subGroup in monitoringEventGroup.SubGroups)
            {
                monitoringEvents.AddRange(AllSmartHomeEventsFromGroup(subGroup));
            }

            var events = monitoringEventGroup.MonitoringEvents.Where(e => e.IsSmartHomeEvent && e is CpxMonitoringEventModel);
            monitoringEvents.AddRange(events);

            return monitoringEvents;
        }

        /// <summary>
        /// Triggers are added by kind, in this order: Z-Wave, then time, then cpx, then zone. The
        /// resulting order depends on kind, not on the order of rule.Events. Events that cannot be
        /// matched are dropped from the list.
        /// </summary>
        private void InitializeTriggers(SmartHomeRuleObservable rule)
        {
            Triggers.Clear();

            if (rule.Events != null)
            {
                foreach (var zWaveEvent in rule.Events.OfType<ZwEvent>())
                {
                    // A Z-Wave event's Detail holds the node number as text. It is parsed as an
                    // integer and matched against SmartDeviceObservable.Node.
                    var nodeId = int.Parse(zWaveEvent.Detail);
                    var smartDevice = _context.CpxObservableDevice.SmartDevices.OfType<SmartDeviceObservable>().SingleOrDefault
                        (e => e.Node == nodeId);
                    if (smartDevice == null)
                        continue;
                    // The stored event is matched to the device's predefined trigger, and the
                    // shared observable is synced to the stored values. If no trigger on the
                    // device equals the event, the event is skipped.
                    var observableTrigger = smartDevice.Triggers.FirstOrDefault(t =>
                        t.ZwEvent.Equals(zWaveEvent));
                    if (observableTrigger == null)
                        continue;
                    // The device's own trigger object is reused, so it becomes the item in
                    // Triggers. MatchTo and SyncModelToEvent copy the stored event's values onto
                    // that shared object.
                    observableTrigger.ZwEvent.MatchTo(zWaveEvent);
                    observableTrigger.SyncModelToEvent(zWaveEvent);
                    Triggers.Add(observableTrigger);
                }

                foreach (var timeEvent in rule.Events.OfType<TimeEvent>())
                {
                    // Time events are not matched against anything. A new observable is built from
                    // the days and time alone.
                    var timeTrigger = new SmartHomeTimeTriggerObservable
                    {
                        DaysOfWeek = timeEvent.DaysOfWeek,
                        Time = timeEvent.Time
                    };
                    Triggers.Add(timeTrigger);
                }

                foreach (var cpxEvent in rule.Events.OfType<CpxEvent>())
                {
                    var monitoringEvent = _smartHomeMonitoringEvents.FirstOrDefault(monitoringEventModelBase =>
                        cpxEvent.Equals(monitoringEventModelBase.SmartHomeCpxEvent));
                    if (monitoringEvent == null) continue;
                    var text = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out _);
                    // The display text is written onto the stored event object itself. Zone-type
                    // monitoring events get the "when zone is monitored" suffix, and other cpx
                    // events show the control name only.
                    cpxEvent.Text = monitoringEvent.IsSmartHomeZoneEvent ? text + " - " +
                        Resource.WhenZoneIsMonitored : text;
                    Triggers.Add(cpxEvent);
                }

                foreach (var zoneEvent in rule.Events.OfType<ZoneEvent>())
                {
                    var monitoringEvent = _smartHomeMonitoringEvents.FirstOrDefault
                        (monitoringEventModelBase => zoneEvent.Equals(monitoringEventModelBase.SmartHomeZoneEvent));
                    if (monitoringEvent == null) continue;
                    var text = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out _);
                    // Zone events always get the "always" suffix, which separates them in the list
                    // from cpx zone triggers.
                    zoneEvent.Text = text + " - " + Resource.Always;
                    Triggers.Add(zoneEvent);
                }
            }
        }

        public async void RemoveTriggersCommand(object elements)
        {
            // Copied into an array first, so the loop below does not enumerate elements while
            // Triggers is being changed. An empty selection returns before any dialog opens.
            var modelsCollection = ((IEnumerable)elements).Cast<object>().ToArray();
            if (modelsCollection.Length == 0) return;

            var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            // One confirmation dialog covers the whole selection, with the count passed in. Each
            // RemoveTrigger call then skips its own dialog because showRemoveDialog is false.
            var result = await _navigationService.Navigate<int, bool>(viewModel, modelsCollection.Length);
            if (result == false) return;

            foreach (var model in modelsCollection)
            {
                await RemoveTrigger(model, false);
            }
        }

        private async Task<bool> RemoveTrigger(object smartHomeTrigger, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(viewModel, 1);
                if (result == false) return false;
            }

            Triggers.Remove(smartHomeTrigger);
            return true;
        }

        public async void EditTriggersCommand()
        {
            var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeEditTriggersViewModel>();
            // The dialog gets a snapshot of the current triggers. A null result means the dialog
            // was dismissed without a result, and the list stays as it is.
            var result = await _navigationService.Navigate<object[], SmartHomeEditTriggersViewModelResult>(viewModel, Triggers.ToArray());
            if (result == null) return;

            // The whole list is replaced, grouped as device triggers, then time triggers, then
            // monitoring events. Each Add raises CollectionChanged, so the header updates once per
            // item.
            Triggers.Clear();
            foreach (var smartDeviceTrigger in result.SmartDevicesTriggers)
                Triggers.Add(smartDeviceTrigger);
            foreach (var timeTrigger in result.TimeTriggers)
                Triggers.Add(timeTrigger);
            foreach (var monitoringEvent in result.MonitoringEventsTriggers)
                Triggers.Add(monitoringEvent);
        }

        private void InitializeActions(SmartHomeRuleObservable rule)
        {
            foreach (var action in rule.Actions)
            {
                // Each stored action is wrapped for display, with the name text taken from the
                // smart-home service.
                var sceneAction = new SmartHomeActionObservable
                {
                    Name = _smartHomeService.GetActionText(action),
                    Action = action
                };
                if (action is TclActionZWave zWaveAction)
                {
                    // Z-Wave actions are bound to the device with the same node. If
                    // CpxObservableDevice is null or no device matches, SmartDevice stays null and
                    // the node is recorded as missing for this rule through SmartHomeHelper.
                    var device = _context.CpxObservableDevice?.SmartDevices.SingleOrDefault
                        (e => e.Node == zWaveAction.Node);
                    sceneAction.SmartDevice = device;
                    if(device == null)
                        SmartHomeHelper.AddRuleMissingDevice(rule, zWaveAction.Node);
                }

                Actions.Add(sceneAction);
            }
        }

        public async void AddActionCommand()
        {
            // Checks the limit before anything else. For example, with a limit of 10 and 10
            // actions present, an alert is shown and no dialog opens.
            if (Actions.Count >= _context.CurrentContext.Counts.SmartHomeActionsPerModel)
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.AllActionsAreOccupied)));
            else
            {
                var hasAnySmartDevice = true;
                // Looks for at least one device whose view model has parameter or advanced-option
                // items. The first such device sets hasAnySmartDevice to false and ends the loop.
                // The flag stays true only when no device qualifies, and then the no-valid-devices
                // alert is shown.
                foreach (var smartDevice in _context.ObservableDevice.SmartDevices)
                {
                    var viewModelDevice = SmartHomeObservableFactory.GetViewModelFromObservableDevice(smartDevice as SmartDeviceObservable);
                    if (viewModelDevice.ParametersGroup.Items.Count + viewModelDevice.AdvancedOptionsGroup.Items.Count <= 0) continue;
                    hasAnySmartDevice = false;
                    break;
                }
                if(hasAnySmartDevice)
                    _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.NoValidSmartDevices)));
                else
                {
                    var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeAddActionViewModel>();
                    // The add-action dialog receives this view model as its
                    // ISmartHomeActionsHolder. A null result adds nothing, and ViewDestroy runs on
                    // the dialog view model in both cases.
                    var action = await _navigationService.Navigate<ISmartHomeActionsHolder, SmartHomeActionObservable>(viewModel, this);
                    if (action != null) Actions.Add(action);
                    viewModel.ViewDestroy();
                }
            }
        }

        public async void RemoveActionsCommand(object elements)
        {
            // Uses the same snapshot-and-single-confirmation pattern as RemoveTriggersCommand, but
            // the selection is cast to SmartHomeActionObservable.
            var modelsCollection = ((IEnumerable)elements).Cast<SmartHomeActionObservable>().ToArray();
            if (modelsCollection.Length == 0) return;

            var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            var result = await _navigationService.Navigate<int, bool>(viewModel, modelsCollection.Length);
            if (result == false) return;

            foreach (var model in modelsCollection)
            {
                await RemoveAction(model, false);
            }
        }

        private async Task<bool> RemoveAction(SmartHomeActionObservable smartHomeSceneAction, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(viewModel, 1);
                if (result == false) return false;
            }

            Actions.Remove(smartHomeSceneAction);
            return true;
        }

        public async void EditActionCommand(object elements)
        {
            var modelsCollections = ((IEnumerable)elements).Cast<SmartHomeActionObservable>().ToArray();
            if (modelsCollections.Length == 0) return;
            // Only the first selected action is edited, even when several are selected.
            var element = modelsCollections.First();
            var viewModelDevice = SmartHomeObservableFactory.GetViewModelFromObservableDevice(element.SmartDevice as SmartDeviceObservable);
            var selectPropertiesViewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeAddActionSelectPropertiesViewModel>();
            // Before navigation, the select-properties view model is initialized with the existing
            // action and false. The device's view model is passed as the navigation parameter.
            selectPropertiesViewModel.Initialize(element, false);
            var editActionResult = await _navigationService.Navigate<SmartDeviceViewModel, SmartHomeActionObservable>(selectPropertiesViewModel, viewModelDevice);
            if (editActionResult != null)
            {
                // The result replaces the original at its own index, so the action's position in
                // the list is kept. A null result leaves the list unchanged.
                var itemIndex = Actions.IndexOf(element);
                Actions[itemIndex] = editActionResult;
            }
        }

        /// <summary>
        /// Turns the screen state into the stored rule form. Time triggers always become
        /// minute-tick events with their days and time. Any other trigger type maps to a null
        /// event. Actions and Events are lists copied from the collections when this runs.
        /// </summary>
        private TclRule ToTclRule()
        {
            var actions = Actions.Select(a => a.Action).ToList();
            var events = Triggers.Select<object, TclEvent>(t =>
            {
                if (t is TclEvent monitoringEvent) return monitoringEvent;
                if (t is SmartHomeTriggerObservable smartDeviceTrigger) return smartDeviceTrigger.ZwEvent;
                if (t is SmartHomeTimeTriggerObservable timeTrigger) 
                    return new TimeEvent {Name = "MINUTE_TICK", DaysOfWeek = timeTrigger.DaysOfWeek, Time = timeTrigger.Time };
                return null;
            }).ToList();
            // The name comes from Rule.Name, which the name item's ChangeStateAction keeps current
            // as the user edits.
            return new TclRule
            {
                Name = Rule.Name,
                Actions = actions,
                Events = events
            };
        }

        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // Each call appends a new rule. Nothing already in either Rules collection is
            // replaced, so calling it twice adds two entries.
            var tclRule = ToTclRule();
            // The observable configuration gets the factory-wrapped rule. A cpx domain device gets
            // the plain TclRule object itself.
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules.Add(SmartHomeRuleFactory.Get(tclRule));
            
            if (device is GaltaLio.Domain.Device.CpxDevice.ICpxDevice cpxDevice)
                cpxDevice.SmartHomeConfiguration.Rules.Add(tclRule);
        }
    }
}
