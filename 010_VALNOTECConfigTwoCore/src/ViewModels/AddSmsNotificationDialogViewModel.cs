/*
 * Builds a dialog where the user enters a phone number and ticks which device monitoring events
 * should trigger an SMS, and returns both as an SmsNotificationModel when the dialog closes.
 * Prepare turns the device's monitoring event groups into a tree of list items, and AddCommand
 * walks that tree to collect each event's checked state. When SmsMessageAutoNumber is supported,
 * each sub-group becomes one checkable item; otherwise sub-groups become nested groups. _basedOn
 * is read only while the tree is built, so InitWith must run before Prepare for an existing
 * notification's selections to appear.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.Events;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Sms;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ObservableDevice.Monitoring.MonitoringEvent;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddSmsNotificationDialogViewModel : BaseDialogViewModel<ISmsNotification, SmsNotificationModel>
    {
        private IList<ListItemModel> _phoneNumberGroup;
        private IList<ListItemModel> _eventsGroup;
        private bool _isValid;
        /// <summary>
        /// One phone number item, created once; PhoneNumberGroup shows it and IsValid is computed
        /// from its Value.
        /// </summary>
        private readonly PhoneNumberListItemModel _phoneNumber;
        private readonly IDataContext _context;
        /// <summary>
        /// Stays null for a new notification; InitWith sets it, and the tree then copies checked
        /// states from its EventsState.
        /// </summary>
        private ISmsNotification _basedOn;
        private MonitoringHelper _monitoringHelper;
        
        public IList<ListItemModel> PhoneNumberGroup
        {
            get => _phoneNumberGroup;
            set => SetProperty(ref _phoneNumberGroup, value);
        }
        
        public IList<ListItemModel> EventsGroup
        {
            get => _eventsGroup;
            set => SetProperty(ref _eventsGroup, value);
        }

        public bool IsValid
        {
            get => _isValid;
            set => SetProperty(ref _isValid, value);
        }

        /// <summary>
        /// Empty by default; InitWith sets it to Resource.Save when an existing notification is
        /// being edited.
        /// </summary>
        public string AddButtonText { get; set; } = "";

        public AddSmsNotificationDialogViewModel(IDataContext context)
        {
            _context = context;
            _phoneNumber = new PhoneNumberListItemModel(15)
            {
                Text = Resource.PhoneNumber,
                ErrorMessage = Resource.InvalidDataFormat
            };
        }

        /// <summary>
        /// The parameter is ignored here; an existing notification is passed in through InitWith
        /// instead.
        /// </summary>
        public override void Prepare(ISmsNotification parameter)
        {
            Prepare();
        }

        public override void Prepare()
        {
            // A new helper is built from the current observable device on each Prepare; it
            // supplies event names and visibility in the non-auto-number path.
            _monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
            EventsGroup = new List<ListItemModel>();
            foreach (var monitoringGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                var mainGroup = new MonitoringGroupListItemModel
                {
                    Id = monitoringGroup.Id,
                    Text = monitoringGroup.Name,
                    Info = monitoringGroup.Description,
                };
                AddSubGroupsAndEvents(mainGroup, monitoringGroup);
                // Top-level groups that end up with no SMS-capable items are left out of the
                // dialog.
                if (mainGroup.Items.Count <= 0)
                    continue;
                EventsGroup.Add(mainGroup);
                // Runs after the group's items are added, so its toggle text reflects its
                // children.
                UpdateGroupInfo(mainGroup);
            }
        }

        public void InitWith(ISmsNotification parameter)
        {
            _basedOn = parameter;
            _phoneNumber.Value = parameter.PhoneNumber;
            // Validity is computed at once so that an existing valid number lets the user save
            // without editing it.
            IsValid = Functions.IsPhoneNumber(_phoneNumber.Value);
            AddButtonText = Resource.Save;
        }
        
        public override Task Initialize()
        {
            InitializeGroups();
            AddActions();
            return base.Initialize();
        }

        private void InitializeGroups()
        {
            PhoneNumberGroup = new List<ListItemModel> {_phoneNumber};
        }

        private void AddActions()
        {
            // Every change to the phone number re-runs the check, keeping IsValid current.
            _phoneNumber.ChangeStateAction = () =>
            {
                IsValid = Functions.IsPhoneNumber(_phoneNumber.Value);
            };
        }

        /// <summary>
        /// Collects the selection from every top-level group into a fresh list, then closes the
        /// dialog with that list and the number as the result.
        /// </summary>
        public async void AddCommand()
        {
            var result = new DeviceEventsSelectionList();
            foreach (var mainGroup in EventsGroup.OfType<MonitoringGroupListItemModel>())
            {
                SetEventsState(mainGroup, ref result);
            }

            await CloseCommand(new SmsNotificationModel
            {
                PhoneNumber = _phoneNumber.Value,
                EventsState = result
            });
        }

        /// <summary>
        /// Writes the group's own events with the group's checked state first, then events from its
        /// visible checkable children, then recurses into visible nested groups. A child that lists
        /// the same event is written later than its parent group.
        /// </summary>
        public void SetEventsState(MonitoringGroupListItemModel group, ref DeviceEventsSelectionList eventsSelection)
        {
            if (group.ExtraData is IEnumerable<MonitoringEventBase> events)
            {
                var groupChecked = group.CheckedObservable; 
                foreach (var eventBase in events)
                {
                    eventsSelection.SetEvent(eventBase, groupChecked);    
                }
            }

            if (group.Items != null)
            {
                // Items whose IsVisibleExpanded is false are skipped, so their events are not
                // written here.
                foreach (var subGroup in
                    group.Items.OfType<CheckableListItemModel>().Where(c => c.IsVisibleExpanded))
                {
                    if (subGroup.ExtraData is IEnumerable<MonitoringEventBase> subEvents)
                    {
                        var subGroupChecked = subGroup.CheckedObservable;
                        foreach (var eventBase in subEvents)
                        {
                            eventsSelection.SetEvent(eventBase, subGroupChecked);    
                        }
                    }
                }

                foreach (var item in
                    group.Items.OfType<MonitoringGroupListItemModel>().Where(c => c.IsVisibleExpanded))
                {
                    SetEventsState(item, ref eventsSelection);
                }
            }
        }

        /// <summary>
        /// Fills mainGroup with items for the SMS-capable sub-groups and events of
        /// monitoringEventGroup, recursing through sub-groups when auto-numbering is not supported.
        /// </summary>
        private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var subGroup in monitoringEventGroup.SubGroups)
            {
                // A sub-group with no SMS notification event gets no item at all.
                if (subGroup.MonitoringEvents.Where(e => e.IsSmsNotificationEvent).Count() > 0)
                {
                    // With auto-numbering, the whole sub-group becomes one checkable item holding
                    // all its device events, and it is checked when any of them is already
                    // selected.
                    if (_context.CurrentContext.Properties.Support.SmsMessageAutoNumber)
                    {
                        var checkableSubGroup = new CheckableListItemModel
                        {
                            Id = subGroup.Id,
                            Text = subGroup.Name,
                            Parent = mainGroup,
                            ExtraData = subGroup.GetDeviceEvents(),
                        };
                        if (_basedOn != null)
                            checkableSubGroup.CheckedState = _basedOn.EventsState.AnySelected(checkableSubGroup.ExtraData);
                        UpdateGroupInfoLabel(checkableSubGroup);
                        mainGroup.Items.Add(checkableSubGroup);
                        checkableSubGroup.ChangeStateActionWithCaller = UpdateParentInfo;
                        // Calling the action once right away refreshes the toggle text of the
                        // ancestor groups.
                        checkableSubGroup.ChangeStateActionWithCaller(checkableSubGroup);
                        
                    }
                    else
                    {
                        // Without auto-numbering, the sub-group becomes a nested group built by
                        // recursion and is kept only if it ends up with items.
                        var groupModel = new MonitoringGroupListItemModel
                        {
                            Id = subGroup.Id,
                            Text = subGroup.Name,
                            Parent = mainGroup,
                            ExtraData = subGroup.GetDeviceEvents()
                        };
                        AddSubGroupsAndEvents(groupModel, subGroup);
                        if (groupModel.Items.Count > 0)
                        {
                            groupModel.ChangeStateActionWithCaller = UpdateParentInfo;
                            mainGroup.Items.Add(groupModel);
                            
                            if (_basedOn != null)
                                groupModel.CheckedState = _basedOn.EventsState.AnySelected(groupModel.ExtraData);
                            UpdateGroupInfoLabel(groupModel);
                            groupModel.ChangeStateActionWithCaller(groupModel);
                        }
                    }
                }
            }
            
            // Direct events of this group; only those marked as SMS notification events get an
            // item.
            foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
            {
                if (monitoringEvent.IsSmsNotificationEvent)
                {
                    var eventId = monitoringEvent.DeviceEvent.Id;
                    var monitoringEventItemModel = new CheckableListItemModel
                    {
                        Id = eventId,
                        Text = monitoringEvent.Name,
                        Parent = mainGroup,
                        ExtraData = new List<MonitoringEventBase>
                        {
                            monitoringEvent.DeviceEvent
                        },
                    };
                    monitoringEventItemModel.ChangeStateActionWithCaller = UpdateParentInfo;
                    if (_basedOn != null)
                        monitoringEventItemModel.Checked = _basedOn.EventsState[monitoringEvent.DeviceEvent.Id];

                    if (_context.CurrentContext.Properties.Support.SmsMessageAutoNumber)
                    {
                        // A Grouped event's item also carries the UnGrouped event with the same
                        // EventType, so one checkbox sets both. First throws if no such UnGrouped
                        // event exists in the group.
                        if (monitoringEvent.MonitoringGroupType == MonitoringGroupType.Grouped)
                        {
                            var events = monitoringEventGroup.MonitoringEvents.ToList();
                            var ungrouped = events.First(e => e.DeviceEvent.EventType == monitoringEvent.DeviceEvent.EventType && e.MonitoringGroupType == MonitoringGroupType.UnGrouped);
                            monitoringEventItemModel.ExtraData = new List<MonitoringEventBase>
                            {
                                monitoringEvent.DeviceEvent, ungrouped.DeviceEvent,
                            };
                        }

                        // UnGrouped events get no item of their own on this path; the item is
                        // labelled with NameGrouped.
                        if (monitoringEvent.MonitoringGroupType == MonitoringGroupType.None || monitoringEvent.MonitoringGroupType == MonitoringGroupType.Grouped)
                        {
                            monitoringEventItemModel.Text = monitoringEvent.NameGrouped;
                            mainGroup.Items.Add(monitoringEventItemModel);    
                        }
                    }
                    else
                    {
                        // The helper provides both the label and whether the item is visible;
                        // hidden items are still added but are skipped in SetEventsState.
                        var name = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out var isVisibleExpanded);
                        monitoringEventItemModel.Text = name;
                        monitoringEventItemModel.IsVisibleExpanded = isVisibleExpanded;
                        mainGroup.Items.Add(monitoringEventItemModel);   
                    }
                }
            }
        }

        /// <summary>
        /// Walks up through the Parent links and refreshes the toggle text of each
        /// MonitoringGroupListItemModel ancestor. For an event inside a sub-group inside a main
        /// group, the sub-group is refreshed first and then the main group. The walk stops at the
        /// first parent that is null or not such a group.
        /// </summary>
        private void UpdateParentInfo(ListItemModel sender)
        {
            if (sender is null)
                return;
            if (!(sender.Parent is MonitoringGroupListItemModel group)) 
                return;
            group.UpdateToggleText();
            UpdateParentInfo(sender.Parent);
        }

        /// <summary>
        /// Unlike UpdateParentInfo, this also refreshes the sender itself before walking up through
        /// its ancestors.
        /// </summary>
        private void UpdateGroupInfo(ListItemModel sender)
        {
            if (sender == null)
                return;
            if (!(sender is MonitoringGroupListItemModel group)) 
                return;
            group.UpdateToggleText();
            UpdateParentInfo(sender);
        }
        
        /// <summary>
        /// Recurses to the parent before updating itself, so ancestors are refreshed from the top
        /// down. It returns at once for any item that is not a MonitoringGroupListItemModel.
        /// </summary>
        private void UpdateGroupInfoLabel(ListItemModel group)
        {
            if (group == null)
                return;
            if (!(group is MonitoringGroupListItemModel group2)) 
                return;
            UpdateGroupInfoLabel(group.Parent);
            group2.UpdateToggleText();
        }
    }
}
