/*
 * Shared base for the monitoring pages, which let the user pick which device events are reported
 * over a channel and choose a factory or custom encryption key. Subclasses supply the channel
 * type, a predicate that reads whether an event is selected, and an action that writes the
 * selection back. Initialize rebuilds the Events group from the device's monitoring event groups
 * as a tree of group and checkbox items. UpdateGroupsVisibility refreshes labels and visibility
 * when the view appears, after a left-menu change or before navigation, and SynchronizeEvents
 * copies checkbox states back into the event models. Subclasses set Initializing around loading so
 * that restoring the key selector does not open the key dialog.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class MonitoringViewModelBase : BaseViewModel, IEventsSynchronizer
    {
        /// <summary>
        /// Length limit handed to the key dialog as HexMaxSize.
        /// </summary>
        private readonly int _valnotecEncryptionKeyMaxLength;
        /// <summary>
        /// Key value that counts as the factory key. Subclasses compare the stored parameter with
        /// it to pick Factory or Custom, and they write it back when no custom key is set.
        /// </summary>
        protected readonly string DefaultKey;
        private GroupListItemModel _eventsGroup;
        private GroupListItemModel _securityGroup;
        protected readonly ComboBoxListItemModel EncryptionKey;
        
        private bool _isInstallerMode;
        private bool _isVisible;
        /// <summary>
        /// True while a subclass loads a configuration. During that time the key selector's change
        /// action does nothing, so restoring Custom from the device does not open the dialog.
        /// </summary>
        protected bool Initializing;
        /// <summary>
        /// Custom key that was entered or loaded; it is empty while the factory key is in use.
        /// </summary>
        protected string EncryptionKeyValue;
        protected readonly IDataContext _context;
        protected MonitoringHelper _monitoringHelper;

        public GroupListItemModel EventsGroup
        {
            get => _eventsGroup;
            set => SetProperty(ref _eventsGroup, value);
        }

        public GroupListItemModel SecurityGroup
        {
            get => _securityGroup;
            set => SetProperty(ref _securityGroup, value);
        }
        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set => SetProperty(ref _isInstallerMode, value);
        }

        public bool IsVisible
        {
            get => _isVisible;
            set => SetProperty(ref _isVisible, value);
        }

        protected MonitoringViewModelBase(IDataContext context)
        {
            _valnotecEncryptionKeyMaxLength = 63;
            DefaultKey = "000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1";
            _eventsGroup = new GroupListItemModel { Text = Resource.Events};
            _securityGroup = new GroupListItemModel { Text = Resource.Security };
            EncryptionKey = new ComboBoxListItemModel
            {
                Text = Resource.EncryptionKey,
                ComboBoxItems = new List<object> {Resource.Factory, Resource.Custom},
                ExtraData = "ENCRYPTION"
            };
            _context = context;
            _monitoringHelper = new MonitoringHelper(context.ObservableDevice);
            EncryptionKeyValue = string.Empty;
            // Both calls dereference EncryptionKey and the groups, so they must run after those
            // fields are assigned above.
            InitializeGroups();
            AddActions();
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<LeftMenuItemsChangedMessage>(LeftMenuItemsChanged));
        }

        /// <summary>
        /// A left-menu change reruns the appearing logic, which recomputes event labels and
        /// visibility and, in subclasses, the page's IsVisible.
        /// </summary>
        private void LeftMenuItemsChanged(LeftMenuItemsChangedMessage message)
        {
            ViewAppearing();
            return;
        }

        private void AddActions()
        {
            // Choosing Custom opens the key dialog. Any other choice clears the custom value, so
            // the subclasses' UpdateContext writes DefaultKey.
            EncryptionKey.ChangeStateAction = () =>
            {
                if (Initializing)
                {
                    return;
                }

                // The interpolation turns the selected object into text, with null becoming empty,
                // so it can be compared with the resource string.
                if($"{EncryptionKey.SelectedItem}" == Resource.Custom)
                    AddEncryptionKey();
                else
                    EncryptionKeyValue = string.Empty;
                return;
            };
        }

        private void InitializeGroups()
        {
            SecurityGroup.Items = new List<ListItemModel>()
            {
                EncryptionKey
            };
        }

        public void EditConnectionChannelsCommand()
        {
            _messenger.Publish(new ShowConnectionChannelsDialogMessage(this));
        }

        /// <summary>
        /// For each top-level monitoring group, this recomputes every event checkbox's label and
        /// visibility through MonitoringHelper and runs its change action. It counts the visible
        /// events plus every subgroup, and the group is shown expanded only when that count is
        /// above zero. For example, a group with three events, one of them visible, and no
        /// subgroups gets a count of 1 and stays shown.
        /// </summary>
        protected void UpdateGroupsVisibility()
        {
            foreach (var group in EventsGroup.Items.OfType<MonitoringGroupListItemModel>())
            {
                var monitoringEventsCount = 0;
                foreach (var subEvent in group.GetAllCheckBoxes())
                {
                    // Checkboxes whose ExtraData is not a CPX event are left untouched and not
                    // counted.
                    if (subEvent.ExtraData is CpxMonitoringEventModel monitoringEvent)
                    {
                        var controlName = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out var visible);
                        subEvent.Text = controlName;
                        subEvent.IsVisibleExpanded = visible;
                        subEvent.IsVisible = visible;
                        subEvent.ChangeStateAction?.Invoke();
                        if(visible)
                            monitoringEventsCount++;
                    }
                }
                // Subgroups are counted whether or not they are visible, so a group with any
                // subgroup stays shown even when all its direct events are hidden.
                foreach (var subGroup in group.GetAllSubGroups())
                {
                    subGroup.ChangeStateAction?.Invoke();
                    monitoringEventsCount++;
                }
                group.IsVisibleExpanded = monitoringEventsCount > 0;
            }
        }

        /// <summary>
        /// Refreshes the groups before leaving the page and always allows the navigation.
        /// </summary>
        public override async Task<bool> BeforeNavigate()
        {
            UpdateGroupsVisibility();
            return true;
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            UpdateGroupsVisibility();
        }

        /// <summary>
        /// Opens the key dialog with the length limit and a title that depends on Type.
        /// </summary>
        private async void AddEncryptionKey()
        {
            var encryptionKeySettings = new AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel
            {
                HexMaxSize = _valnotecEncryptionKeyMaxLength,
                IsHexCheckedVisible = false
            };

            var dialogViewModel = Mvx.IoCProvider.IoCConstruct<AddEncryptionKeyDialogViewModel>();
            dialogViewModel.Title = Type == MonitoringType.Sms
                ? Resource.SmsEncryptionKey
                : Resource.TcpEncryptionKey; 

            var result = await _navigationService.Navigate<AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel, string>(dialogViewModel, encryptionKeySettings);
            // A non-null result replaces the custom key, while a null result keeps the previous
            // one.
            EncryptionKeyValue = result ?? EncryptionKeyValue;
            // When the dialog returns nothing and no custom key existed before, the selector falls
            // back to Factory so it does not show Custom without a key.
            if (result == null && string.IsNullOrEmpty(EncryptionKeyValue))
            {
                EncryptionKey.SelectedItem = Resource.Factory;
            }
        }

        private void Search(SearchMessage message)
        {
            // Only a visible page contributes results, so a hidden channel page adds no search
            // group.
            if(!IsShown)
                return;

            // Matches from both groups go into one group headed by the page title, with security
            // matches first.
            var generalGroup = new SearchedElementsGroup { Header = Title};

            SearchAssistant.AddGroup(this, _securityGroup, generalGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _eventsGroup, generalGroup, message.SearchText);

            message.SearchElementsGroups.Add(generalGroup);
        }

        protected virtual void Initialize(NewConfigurationMessage message)
        {
            // In installer mode the security group, and with it the key selector, is hidden.
            IsInstallerMode = _context.CurrentContext.AuthorizationType == GaltaLio.Domain.Connection.AuthorizationType.Installer;

            SecurityGroup.IsVisible = !IsInstallerMode;

            // The tree is rebuilt from scratch on every new configuration.
            EventsGroup.Items.Clear();
            foreach (var group in _context.ObservableDevice.MonitoringEventGroups)
            {
                var monitoringGroupModel = new MonitoringGroupListItemModel
                {
                    Id = group.Id,
                    Text = group.Name,
                    Info = group.Description
                };

                AddSubGroupsAndEvents(monitoringGroupModel, group);

                // A top-level group with no items after filtering is left out. Kept groups get
                // their sub-item actions wired and their subgroups' toggle texts updated before
                // they are added.
                if (monitoringGroupModel.Items.Count > 0) {
                    monitoringGroupModel.CreateSubItemsActions();
                    foreach (var mg in monitoringGroupModel.GetAllSubGroups()) {
                        mg.UpdateToggleText();
                    }

                    EventsGroup.Items.Add(monitoringGroupModel);
                }
            }
        }

        /// <summary>
        /// This method recurses: it adds subgroups first, then events, to mainGroup. A subgroup is
        /// added only if it ended up with items, so empty branches vanish at every depth. Only CPX
        /// events flagged IsMonitoringEvent become checkboxes, and their initial state comes from
        /// the subclass's IsEventSelected.
        /// </summary>
        private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var subMonitoringEventGroup in monitoringEventGroup.SubGroups)
            {
                var newGroup = new MonitoringGroupListItemModel
                {
                    Id = subMonitoringEventGroup.Id,
                    Text = subMonitoringEventGroup.Name,
                    Parent = mainGroup
                };

                AddSubGroupsAndEvents(newGroup, subMonitoringEventGroup);

                // A checked child marks its parent checked without firing the parent's actions, so
                // selection propagates upward while the tree is built.
                if (newGroup.CheckedObservable)
                {
                    if (newGroup.Parent is MonitoringGroupListItemModel group)
                        group.SetCheckedWithNoActions(newGroup.CheckedObservable);
                }

                if (newGroup.Items.Count > 0)
                    mainGroup.Items.Add(newGroup);
            }

            foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
            {
                if (monitoringEvent is CpxMonitoringEventModel { IsMonitoringEvent: true } model)
                {

                    var newMonitoringEvent = new CheckableListItemModel
                    {
                        Id = monitoringEvent.DeviceEvent.Id + 1,
                        Text = monitoringEvent.Name,
                        Parent = mainGroup,
                        ExtraData = monitoringEvent,
                        CheckedObservable = IsEventSelected(model)
                    };

  
                    if (newMonitoringEvent.CheckedObservable)
                    {
                        if(newMonitoringEvent.Parent is MonitoringGroupListItemModel group)
                            group.SetCheckedWithNoActions(newMonitoringEvent.CheckedObservable);
                    }

                    // The label and visibility come from the same helper call that
                    // UpdateGroupsVisibility uses later.
                    var controlName = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out var visible);
                    newMonitoringEvent.Text = controlName;
                    newMonitoringEvent.IsVisibleExpanded = visible;

                    mainGroup.Items.Add(newMonitoringEvent);
                }
            }
        }

        /// <summary>
        /// Writes every checkbox state back to its event model through the subclass's SetEvent. It
        /// is part of IEventsSynchronizer together with SynchronizeOrder.
        /// </summary>
        public void SynchronizeEvents()
        {
            foreach (var group in EventsGroup.Items.OfType<MonitoringGroupListItemModel>())
            {
                foreach (var checkbox in group.GetAllCheckBoxes())
                {
                    var isSelected = checkbox.CheckedObservable;
                    // A checkbox without a CPX event yields null here, and PrepareEvent then skips
                    // it.
                    var monitoringEvent = checkbox.ExtraData as CpxMonitoringEventModel;
                    PrepareEvent(monitoringEvent, isSelected);
                }

            }
        }

        private void PrepareEvent(CpxMonitoringEventModel monitoringEvent, bool isSelected)
        {
            if (monitoringEvent == null)
                return;

            var settedEvent = new SetMonitoringEventModel
            {
                MonitoringEventModel = monitoringEvent,
                IsSelected = isSelected
            };
            SetEvent(settedEvent);
        }
        
        protected enum MonitoringType
        {
            TcpIp,
            Sms,
        }

        protected abstract MonitoringType Type { get; }
        public int SynchronizeOrder => 0;
        /// <summary>
        /// Search reads this value, so only a page whose channel is present contributes search
        /// results.
        /// </summary>
        public bool IsShown => IsVisible;
        protected abstract Func<CpxMonitoringEventModel, bool> IsEventSelected { get; }
        protected abstract Action<SetMonitoringEventModel> SetEvent { get; }
    }
}
