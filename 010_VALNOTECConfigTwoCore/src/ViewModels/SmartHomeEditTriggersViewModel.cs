/*
 * Lets the user edit the triggers of a smart-home model across three tabs: timetables, device
 * states and monitoring events. Prepare first rebuilds the monitoring event tree and a cloned
 * device list from the data context. It then applies the incoming mixed object array of triggers
 * to those fresh items, matching them by display name, id and runtime type, or by event equality.
 * The user edits these items, and SaveCommand gathers every selected or checked entry into a
 * SmartHomeEditTriggersViewModelResult. It closes the dialog only if the total stays within the
 * per-model trigger limit.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Utils;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeEditTriggersViewModel : BrabeTia.MvvmApp.ViewModels.BaseDialogViewModel<object[], SmartHomeEditTriggersViewModelResult>
    {
        /// <summary>
        /// The three tab flags are kept mutually exclusive by the selection commands, each of which
        /// sets one flag true and the other two false.
        /// </summary>
        private bool _isTimetableSelected;
        private bool _isDeviceEventSelected;
        private bool _isSmartDevicesStateSelected;
        /// <summary>
        /// Root of the monitoring event tree. InitializeMonitoringEvents refills its Items with one
        /// node per device event group that ends up holding at least one item.
        /// </summary>
        private GroupListItemModel _eventsGroup = new GroupListItemModel { Text = Resource.ReactToEvents };
        private ObservableCollection<TimetableTriggerViewModel> _timetableViewModels;
        private ObservableCollection<SmartDeviceObservable> _smartDevices;
        /// <summary>
        /// Flat list of the event checkboxes built with IsVisibleExpanded true. Prepare searches
        /// only this list to re-check incoming event triggers, so an event that was built hidden is
        /// never re-checked. The list is cleared on every rebuild.
        /// </summary>
        private readonly IList<CheckableListItemModel> _visibleMonitoringEventItems;
        private readonly IDataContext _context;
        /// <summary>
        /// Built once from the device in the constructor. It supplies each event's display text and
        /// whether the event is shown.
        /// </summary>
        private readonly MonitoringHelper _monitoringHelper;

        public override string Title => Resource.EditTriggers;

        public bool IsTimetableSelected
        {
            get { return _isTimetableSelected; }
            set { SetProperty(ref _isTimetableSelected, value); }
        }

        public bool IsDeviceEventSelected
        {
            get { return _isDeviceEventSelected; }
            set { SetProperty(ref _isDeviceEventSelected, value); }
        }

        public bool IsSmartDevicesStateSelected
        {
            get { return _isSmartDevicesStateSelected; }
            set { SetProperty(ref _isSmartDevicesStateSelected, value); }
        }

        public GroupListItemModel EventsGroup
        {
            get { return _eventsGroup; }
            set { SetProperty(ref _eventsGroup, value); }
        }

        public ObservableCollection<TimetableTriggerViewModel> TimetableViewModels
        {
            get => _timetableViewModels;
            set => SetProperty(ref _timetableViewModels, value);
        }

        public ObservableCollection<SmartDeviceObservable> SmartDevices
        {
            get => _smartDevices;
            set => SetProperty(ref _smartDevices, value);
        }

        /// <summary>
        /// The collections are created here rather than in Prepare, because Prepare adds to them
        /// and the bindings need them before any data arrives.
        /// </summary>
        public SmartHomeEditTriggersViewModel(IDataContext context)
        {
            _context = context;
            _monitoringHelper = new MonitoringHelper(context.ObservableDevice);
            _visibleMonitoringEventItems = new List<CheckableListItemModel>();

            CreateObservableCollections();
        }

        private void CreateObservableCollections()
        {
            SmartDevices = new ObservableCollection<SmartDeviceObservable>();
            // Raises a change for the property itself on every add, remove or clear, so bindings
            // to SmartDevices are notified and not only the collection's own listeners.
            SmartDevices.CollectionChanged += (s, e) => RaisePropertyChanged(() => SmartDevices);

            TimetableViewModels = new ObservableCollection<TimetableTriggerViewModel>();
            TimetableViewModels.CollectionChanged += (s, e) => RaisePropertyChanged(() => TimetableViewModels);
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            // The device-event tab is selected every time the view appears, whatever tab was shown
            // before.
            DeviceEventSelectedCommand();
        }

        /// <summary>
        /// The parameter mixes three trigger kinds, and OfType splits them by runtime type. The
        /// tree and the device clones must be built first, because the event and device triggers
        /// are matched against them.
        /// </summary>
        public override void Prepare(object[] parameter)
        {
            InitializeMonitoringEvents();
            InitializeDevices();

            // Each time trigger becomes a new timetable editor that carries over its days of week
            // and its time.
            foreach (var trigger in parameter.OfType<SmartHomeTimeTriggerObservable>())
            {
                var viewModel = new TimetableTriggerViewModel();
                viewModel.DaysOfWeekListItem.SelectDaysOfWeek(trigger.DaysOfWeek);
                viewModel.Time.Time = trigger.Time;
                TimetableViewModels.Add(viewModel);
            }

            foreach (var deviceTrigger in parameter.OfType<SmartHomeTriggerObservable>())
            {
                // A device is matched by display name using an ordinal comparison, and the first
                // match wins. A trigger whose device name is not in the list is dropped.
                var device = SmartDevices.FirstOrDefault(d => string.Equals(d.DisplayName, deviceTrigger.ConnectedDevice.DisplayName));
                if (device == null)
                {
                    continue;
                }

                // An incoming item matches a clone trigger only when the Id and the exact runtime
                // type are both equal, so the casts below never yield null.
                foreach (var trigger in device.Triggers)
                {
                    var item1 = trigger.ListItemModel.ListItem;
                    var item2 = deviceTrigger.ListItemModel.ListItem;

                    // For the four known item kinds the incoming value is copied into the clone's
                    // item and the trigger counts as selected. For any other kind, the trigger
                    // stays selected only if the incoming trigger was.
                    var isSelected = false;
                    if (item1.Id == item2.Id && item1.GetType() == item2.GetType())
                    {
                        // Example: an incoming slider with LowerValue 20 and Value 80 copies both
                        // bounds, so the clone shows the same 20–80 range.
                        if (item2 is RangeSliderListItemModel listItem)
                        {
                            (item1 as RangeSliderListItemModel).Value = listItem.Value;
                            (item1 as RangeSliderListItemModel).LowerValue = listItem.LowerValue;
                            isSelected = true;
                        }

                        if (item2 is RangeSliderFloatingListItemModel floatingListItem)
                        {
                            (item1 as RangeSliderFloatingListItemModel).Value = floatingListItem.Value;
                            (item1 as RangeSliderFloatingListItemModel).LowerValue = floatingListItem.LowerValue;
                            isSelected = true;
                        }

                        if (item2 is CheckableListItemModel checkableListItem)
                        {
                            (item1 as CheckableListItemModel).Checked = checkableListItem.Checked;
                            isSelected = true;
                        }

                        if (item2 is ComboBoxListItemModel comboBoxListItem)
                        {
                            (item1 as ComboBoxListItemModel).SelectedItem = comboBoxListItem.SelectedItem;
                            isSelected = true;
                        }

                        // A matched trigger of a known kind therefore always ends up selected,
                        // even if the incoming trigger's IsSelected was false.
                        trigger.ListItemModel.IsSelected = isSelected || deviceTrigger.ListItemModel.IsSelected;
                    }
                }
            }

            // ExtraData of each visible checkbox is the MonitoringEventModelBase set when the tree
            // was built. The trigger matches if it equals either the CPX form or the zone form of
            // that event.
            foreach (var eventTrigger in parameter.OfType<TclEvent>())
            {
                var cpxEvent = _visibleMonitoringEventItems.FirstOrDefault(
                    el =>
                    {
                        var monitorItemEvent = el.ExtraData as MonitoringEventModelBase;

                        return eventTrigger.Equals(monitorItemEvent.SmartHomeCpxEvent) ||
                               eventTrigger.Equals(monitorItemEvent.SmartHomeZoneEvent);
                    });
                if (cpxEvent == null)
                {
                    continue;
                }

                cpxEvent.Checked = true;

                // Two items means AddZoneEventSourceRadios ran, so index 0 is the Observable
                // ("Always") radio and index 1 is the Config radio. Example: a trigger with Source
                // Config unchecks the first radio and checks the second.
                if (cpxEvent.Items.Count == 2)
                {
                    (cpxEvent.Items[0] as RadioButtonItemModel).Checked = eventTrigger.Source == TclEventSource.Observable;
                    (cpxEvent.Items[1] as RadioButtonItemModel).Checked = eventTrigger.Source == TclEventSource.Config;
                }
            }
        }

        public void DeviceEventSelectedCommand()
        {
            IsDeviceEventSelected = true;
            IsTimetableSelected = IsSmartDevicesStateSelected = false;
        }

        public void TimetablesSelectedCommand()
        {
            IsTimetableSelected = true;
            IsDeviceEventSelected = IsSmartDevicesStateSelected = false;
        }

        public void SmartDevicesStateSelectedCommand()
        {
            IsSmartDevicesStateSelected = true;
            IsTimetableSelected = IsDeviceEventSelected = false;
        }

        /// <summary>
        /// The result is built first, so the limit check counts exactly what would be returned.
        /// Example: with a limit of 16, 10 time, 5 event and 3 device triggers total 18. The info
        /// dialog then shows 16 and 18, and the dialog stays open. A total equal to the limit is
        /// accepted.
        /// </summary>
        public async void SaveCommand()
        {
            var viewModelResult = new SmartHomeEditTriggersViewModelResult
            {
                SmartDevicesTriggers = GetAllDeviceTriggers(),
                MonitoringEventsTriggers = GetAllMonitoringEvents(),
                TimeTriggers = GetAllTimeTriggers()
            };

            var triggerCount = viewModelResult.TimeTriggers.Count + viewModelResult.MonitoringEventsTriggers.Count + viewModelResult.SmartDevicesTriggers.Count;
            if (triggerCount > _context.CurrentContext.Counts.SmartHomeTriggersPerModel)
            {
                var message = Resource.TooManyTriggersSelected.FormatTemplateWith(_context.CurrentContext.Counts.SmartHomeTriggersPerModel, triggerCount);
                await DialogAssistant.ShowInfoDialog(_navigationService, null, message, Resource.AllTriggersAreOccupied, false);
                return;
            }

            await CloseCommand(viewModelResult);
        }

        /// <summary>
        /// Works on objects returned by Clone, and any clone that is not a SmartDeviceObservable is
        /// skipped. ShowTriggers is turned on only on these copies.
        /// </summary>
        private void InitializeDevices()
        {
            SmartDevices.Clear();
            foreach (var device in _context.ObservableDevice.SmartDevices)
            {
                var clone = device.Clone() as SmartDeviceObservable;
                if (clone == null)
                {
                    continue;
                }

                clone.ShowTriggers = true;
                SmartDevices.Add(clone);
            }

            // One explicit notification after the refill, in addition to the per-change
            // notifications from the collection handler.
            RaisePropertyChanged(() => SmartDevices);
        }

        /// <summary>
        /// Collects selected triggers from every cloned device, in device order and then in trigger
        /// order.
        /// </summary>
        private ICollection<SmartHomeTriggerObservable> GetAllDeviceTriggers()
        {
            var triggers = new List<SmartHomeTriggerObservable>();
            foreach (var device in SmartDevices)
            {
                foreach (var trigger in device.Triggers)
                {
                    if (trigger.ListItemModel.IsSelected)
                    {
                        triggers.Add(trigger);
                    }
                }
            }
            return triggers;
        }

        public void AddTimetableCommand()
        {
            var triggerViewModel = new TimetableTriggerViewModel();
            TimetableViewModels.Add(triggerViewModel);
        }

        /// <summary>
        /// elements is the view's selection as a non-generic sequence, and Cast throws if any entry
        /// is not a TimetableTriggerViewModel. Nothing is removed on an empty selection or when the
        /// confirmation dialog, shown with the count, returns false.
        /// </summary>
        public async void RemoveTimetablesCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<TimetableTriggerViewModel>().ToArray();
            if (modelsCollection.Length == 0)
            {
                return;
            }

            var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            if (!await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, modelsCollection.Length))
            {
                return;
            }

            foreach (var model in modelsCollection)
            {
                TimetableViewModels.Remove(model);
            }
        }

        /// <summary>
        /// An editor with no selected day produces no trigger, so it neither counts toward the
        /// limit nor appears in the result. Example: an editor with Monday and Friday at 07:30
        /// yields one trigger holding both converted days and that time.
        /// </summary>
        private ICollection<SmartHomeTimeTriggerObservable> GetAllTimeTriggers()
        {
            var triggers = new List<SmartHomeTimeTriggerObservable>();

            foreach (var viewModel in TimetableViewModels)
            {
                var days = viewModel.DaysOfWeekListItem.DaysOfWeek
                    .Where(e => e.IsSelected)
                    .Select(e => e.DayOfWeek.ToTclDayOfWeek())
                    .ToList();
                if (days.Count <= 0)
                {
                    continue;
                }

                var trigger = new SmartHomeTimeTriggerObservable
                {
                    Time = viewModel.Time.Time,
                    DaysOfWeek = days
                };

                triggers.Add(trigger);
            }

            return triggers;
        }

        private void InitializeMonitoringEvents()
        {
            // The tree and the visible list are cleared together, so the visible list never refers
            // to checkboxes from an earlier build.
            EventsGroup.Items.Clear();
            _visibleMonitoringEventItems.Clear();

            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                var group = new MonitoringGroupListItemModel
                {
                    Id = monitoringEventGroup.Id,
                    Text = monitoringEventGroup.Name,
                    Info = monitoringEventGroup.Description
                };

                AddSubGroupsAndEvents(group, monitoringEventGroup);

                // A top-level group is kept only if it received children. Its sub-item actions and
                // toggle texts are set up only after the whole subtree exists, so they see every
                // child.
                if (group.Items.Count > 0)
                {
                    group.CreateSubItemsActions();

                    foreach (var subGroup in group.GetAllSubGroups())
                    {
                        subGroup.UpdateToggleText();
                    }

                    EventsGroup.Items.Add(group);
                }
            }
        }

        /// <summary>
        /// Depth-first recursion that builds the subgroups first and then the events. A subgroup is
        /// attached to its parent only if it ended up with items, so branches with no usable event
        /// disappear.
        /// </summary>
        private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var group in monitoringEventGroup.SubGroups)
            {
                var subGroup = new MonitoringGroupListItemModel
                {
                    Id = group.Id,
                    Text = group.Name,
                    Parent = mainGroup
                };

                // A checked subgroup marks its parent checked through SetCheckedWithNoActions,
                // which keeps the sub-item actions from running during the build.
                if (subGroup.CheckedObservable)
                {
                    (subGroup.Parent as MonitoringGroupListItemModel)?.SetCheckedWithNoActions(subGroup.CheckedObservable);
                }

                AddSubGroupsAndEvents(subGroup, group);

                if (subGroup.Items.Count > 0)
                {
                    mainGroup.Items.Add(subGroup);
                }
            }

            foreach (var monitoringEventModel in monitoringEventGroup.MonitoringEvents)
            {
                // Only CPX monitoring events flagged as smart-home events are offered as triggers.
                if (!(monitoringEventModel is CpxMonitoringEventModel) || !monitoringEventModel.IsSmartHomeEvent)
                {
                    continue;
                }

                var control = new CheckableListItemModel
                {
                    Id = monitoringEventModel.DeviceEvent.Id,
                    Text = monitoringEventModel.Name,
                    Parent = mainGroup,
                    ExtraData = monitoringEventModel,
                    CheckedObservable = false
                };

                // The source choice is offered only when the event exists both as a zone event and
                // as a CPX event.
                if (monitoringEventModel.IsSmartHomeZoneEvent && monitoringEventModel.IsSmartHomeCpxEvent)
                {
                    AddZoneEventSourceRadios(control);
                }

                if (control.CheckedObservable)
                {
                    (control.Parent as MonitoringGroupListItemModel)?.SetCheckedWithNoActions(control.CheckedObservable);
                }

                // The helper's name replaces the model name set above. Its visibility flag decides
                // whether the event can be re-checked in Prepare and whether it is saved. Events
                // built hidden are still added to the tree.
                var eventControlText = _monitoringHelper.GetMonitoringEventControlName(monitoringEventModel, false, out var isVisible);
                control.Text = eventControlText;
                control.IsVisibleExpanded = isVisible;

                if (control.IsVisibleExpanded)
                {
                    _visibleMonitoringEventItems.Add(control);
                }

                mainGroup.Items.Add(control);
            }
        }

        /// <summary>
        /// Builds two linked radios, each listing the other as its alternative, with "Always"
        /// (Observable) checked by default. The add order matters, because Prepare and the save
        /// path rely on index 0 being Observable and index 1 being Config.
        /// </summary>
        private static void AddZoneEventSourceRadios(CheckableListItemModel itemModel)
        {
            var choice1 = new RadioButtonItemModel
            {
                ExtraData = TclEventSource.Observable,
                Text = Resource.Always,
                Checked = true,
                IsVisible = false,
            };

            var choice2 = new RadioButtonItemModel
            {
                ExtraData = TclEventSource.Config,
                Text = Resource.WhenZoneIsMonitored,
                Checked = false,
                IsVisible = false,
            };

            choice2.OthersRadioButtons.Add(choice1);
            choice1.OthersRadioButtons.Add(choice2);

            itemModel.Items.Add(choice1);
            itemModel.Items.Add(choice2);
        }

        /// <summary>
        /// Walks the top-level nodes. A node that is not a MonitoringGroupListItemModel becomes
        /// null and is skipped by the guard in AddMonitoringGroupEvents.
        /// </summary>
        private ICollection<TclEvent> GetAllMonitoringEvents()
        {
            var events = new List<TclEvent>();
            foreach (var item in EventsGroup.Items)
            {
                AddMonitoringGroupEvents(events, item as MonitoringGroupListItemModel);
            }

            return events;
        }

        private void AddMonitoringGroupEvents(ICollection<TclEvent> events, MonitoringGroupListItemModel group)
        {
            if (group == null)
            {
                return;
            }

            // Nested groups are handled by recursion first, so events are gathered depth-first in
            // tree order.
            foreach (var item in group.Items)
            {
                if (item is MonitoringGroupListItemModel monitoringGroup)
                {
                    AddMonitoringGroupEvents(events, monitoringGroup);
                }

                // Only events that are both checked and shown are saved.
                if (!(item is CheckableListItemModel monitoringEvent)
                    || !monitoringEvent.CheckedObservable
                    || !monitoringEvent.IsVisibleExpanded)
                {
                    continue;
                }

                var monitoringEventModel = monitoringEvent.ExtraData as MonitoringEventModelBase;
                if (monitoringEventModel == null)
                {
                    continue;
                }

                // Without radios the source defaults to Config, and the event text is the plain
                // label. With a radio checked, " - " and the radio's text are appended; for
                // example, "Door open" with the second radio checked becomes a CpxEvent whose text
                // is "Door open - " followed by that radio's text.
                var selectedChoise = monitoringEvent.Items.FirstOrDefault(e => e is RadioButtonItemModel radio && radio.Checked);
                switch (selectedChoise == null ? TclEventSource.Config : (TclEventSource)selectedChoise.ExtraData)
                {
                    case TclEventSource.Config:
                        events.Add(new CpxEvent
                        {
                            Name = monitoringEventModel.SmartHomeCpxEvent.Name,
                            Detail = monitoringEventModel.SmartHomeCpxEvent.Detail,
                            Text = $"{monitoringEvent.Text}{(selectedChoise == null ? string.Empty : " - " + selectedChoise.Text)}"
                        });
                        break;
                    // The Observable choice saves the zone form of the event instead of the CPX
                    // form.
                    case TclEventSource.Observable:
                        events.Add(new ZoneEvent
                        {
                            Name = monitoringEventModel.SmartHomeZoneEvent.Name,
                            Detail = monitoringEventModel.SmartHomeZoneEvent.Detail,
                            Text = $"{monitoringEvent.Text}{(selectedChoise == null ? string.Empty : " - " + selectedChoise.Text)}"
                        });
                        break;
                }
            }
        }
    }

    /// <summary>
    /// Carries the three trigger lists back to the caller when the dialog closes.
    /// </summary>
    public class SmartHomeEditTriggersViewModelResult
    {
        public ICollection<SmartHomeTriggerObservable> SmartDevicesTriggers { get; set; }
        public ICollection<TclEvent> MonitoringEventsTriggers { get; set; }
        public ICollection<SmartHomeTimeTriggerObservable> TimeTriggers { get; set; }

        /// <summary>
        /// Every list starts empty, so a consumer can read Count even if a property is never
        /// assigned; SaveCommand relies on this when it sums the three counts.
        /// </summary>
        public SmartHomeEditTriggersViewModelResult()
        {
            SmartDevicesTriggers = new List<SmartHomeTriggerObservable>();
            MonitoringEventsTriggers = new List<TclEvent>();
            TimeTriggers = new List<SmartHomeTimeTriggerObservable>();
        }
    }
}
