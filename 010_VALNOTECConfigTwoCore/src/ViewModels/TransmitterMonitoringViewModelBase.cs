/*
 * Builds the shared screen for transmitter monitoring over TCP/IP or SMS: a tree of
 * monitoring-event checkboxes taken from the device's event groups, a security group with an
 * encryption key choice, and a dual-path group. Initialize rebuilds EventsGroup and asks the
 * subclass's IsEventSelected for each checkbox's starting state. SynchronizeEvents later walks the
 * same tree and hands each state back through SetEvent. UpdateGroupsVisibility refreshes labels
 * and visibility when the view appears, before navigation and when left menu items change. Picking
 * Custom for the key opens a dialog that fills EncryptionKeyValue, which subclasses persist.
 */
using BrabeTia.MvvmApp.Events;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Events;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.DataContext;
using GaltaLio.Factories;
using GaltaLio.Factories.Validators;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using static GaltaLio.Models.TimeValue;
using GaltaLio.Resources;
using GaltaLio.Utils;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class TransmitterMonitoringViewModelBase : BaseViewModel, IEventsSynchronizer
    {
        /// <summary>
        /// Chooses the encryption dialog title in AddEncryptionKey; each subclass reports its own
        /// value through Type.
        /// </summary>
        protected enum MonitoringType
        {
            TcpIp,
            Sms
        }

        #region Const
        /// <summary>
        /// Maximum hex length handed to the key dialog as HexMaxSize; the constructor sets it to
        /// 63.
        /// </summary>
        private readonly int _valnotecEncryptionKeyMaxLength;
        /// <summary>
        /// Factory key as held in the configuration; an empty EncryptionKeyValue stands for it, and
        /// subclasses map between the two when reading and writing.
        /// </summary>
        protected readonly string DefaultKey;
        #endregion

        #region Fields
        private GroupListItemModel _eventsGroup;
        private GroupListItemModel _securityGroup;
        protected readonly ComboBoxListItemModel EncryptionKey;
        private GroupListItemModel _dualPathGroup;
        protected readonly CheckableListItemModel MantainConnectionUsingTwoCommunicationChannel;
        protected readonly ComboBoxTimeItemModel ConnectivityTestPeriod;
        protected readonly ComboBoxTimeItemModel FrequencyOfSendingDeviceStatusReports;
        private bool _isInstallerMode;
        private bool _isReadOnly;
        private bool _isVisible;
        /// <summary>
        /// Set by subclasses while they load configuration values, so EncryptionKey's
        /// ChangeStateAction ignores programmatic selection instead of opening the key dialog.
        /// </summary>
        protected bool Initializing;
        /// <summary>
        /// Custom key text; empty means the Factory entry is selected and DefaultKey applies.
        /// </summary>
        protected string EncryptionKeyValue;
        protected readonly IDataContext _context;
        protected MonitoringHelper _monitoringHelper;
        #endregion

        #region Properties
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

        public GroupListItemModel DualPathGroup
        {
            get => _dualPathGroup;
            set => SetProperty(ref _dualPathGroup, value);
        }
        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set => SetProperty(ref _isInstallerMode, value);
        }
        public bool IsReadOnly
        {
            get => _isReadOnly;
            set => SetProperty(ref _isReadOnly, value);
        }
        public bool IsVisible
        {
            get => _isVisible;
            set => SetProperty(ref _isVisible, value);
        }
        public int SynchronizeOrder => 0;
        /// <summary>
        /// Search returns early unless this is true, so only screens flagged visible add results.
        /// </summary>
        public bool IsShown => IsVisible;
        #endregion

        #region Constructor
        protected TransmitterMonitoringViewModelBase(IDataContext context)
        {
            _valnotecEncryptionKeyMaxLength = 63;
            DefaultKey = "000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1";
            _eventsGroup = new GroupListItemModel()
            {
                Text = Resource.Events
            };
            _securityGroup = new GroupListItemModel()
            {
                Text = Resource.Security
            };
            EncryptionKey = new ComboBoxListItemModel()
            {
                Text = Resource.EncryptionKey,
                ComboBoxItems = new List<object>{ Resource.Factory, Resource.Custom },
                ExtraData = "ENCRYPTION"
            };
            _dualPathGroup = new GroupListItemModel()
            {
                Text = Resource.DualPath
            };
            MantainConnectionUsingTwoCommunicationChannel = new CheckableListItemModel()
            {
                Text = Resource.MantainConnectionUsingTwoCommunicationChannels,
                Info = Resource.DisablesStandardBackupServersSupport
            };

            ConnectivityTestPeriod = new ComboBoxTimeItemModel()
            {
                Text = Resource.ConnectivityTestPeriodBackupChannel,
                ComboBoxItems = TimeElementFactory.DualPathConnectivityTestPeriodBackupChannel.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.ConnectivityTestPeriodBackupChannel,
                    Min = 20,
                    Max = 3 * 24 * 60 * 60,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            FrequencyOfSendingDeviceStatusReports = new ComboBoxTimeItemModel()
            {
                Text = Resource.FrequencyOfSendingDeviceStatusReports,
                ComboBoxItems = TimeElementFactory.DualPathFrequencyOfSendingDeviceStatusReports.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.FrequencyOfSendingDeviceStatusReports,
                    Min = 20,
                    Max = 3 * 24 * 60 * 60,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            _context = context;
            // The helper gives each event its displayed control name and a visibility flag, used
            // both while building and while refreshing the tree.
            _monitoringHelper = new MonitoringHelper(context.ObservableDevice);
            EncryptionKeyValue = string.Empty;

            // Both calls use the models created above, so they must come after those assignments.
            InitializeGroups();
            AddActions();
            // Tokens are kept in _subscriptionTokens; a strong reference keeps the handler
            // subscribed even if nothing else holds this view model.
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<LeftMenuItemsChangedMessage>(LeftMenuItemsChanged, MvxReference.Strong));
        }

        /// <summary>
        /// Reruns ViewAppearing so groups are refreshed and subclasses can recompute IsVisible.
        /// </summary>
        private void LeftMenuItemsChanged(LeftMenuItemsChangedMessage message)
        {
            ViewAppearing();
        }

        private void AddActions()
        {
            // Reacts to the combo selection: Custom opens the key dialog, any other choice drops
            // the custom key.
            EncryptionKey.ChangeStateAction = () =>
            {
                if (Initializing)
                {
                    return;
                }
                // Interpolation turns a null SelectedItem into an empty string, so a missing
                // selection falls through to clearing the key.
                if ($"{EncryptionKey.SelectedItem}" == Resource.Custom)
                {
                    AddEncryptionKey();
                    return;
                }
                // With the key cleared, subclasses write DefaultKey back to the device.
                EncryptionKeyValue = string.Empty;
            };
        }

        private void InitializeGroups()
        {
            SecurityGroup.Items = new List<ListItemModel>()
            {
                EncryptionKey
            };
            // The test period sits under the checkbox, not directly in DualPathGroup, so it is
            // nested below the dual-path option.
            MantainConnectionUsingTwoCommunicationChannel.Items = new List<ListItemModel>()
            {
                ConnectivityTestPeriod
            };
            DualPathGroup.Items = new List<ListItemModel>()
            {
                MantainConnectionUsingTwoCommunicationChannel
            };
        }

        public void EditConnectionChannelsCommand()
        {
            _messenger.Publish(new ShowConnectionChannelsDialogMessage(this));
        }

        /// <summary>
        /// For each top-level event group, recomputes every checkbox's label and visibility, then
        /// shows the group only if at least one checkbox or any subgroup remains.
        /// </summary>
        protected void UpdateGroupsVisibility()
        {
            foreach (var monitoringEventGroup in EventsGroup.Items.OfType<MonitoringGroupListItemModel>())
            {
                var visibleElementsCount = 0;
                foreach (var checkableListItemModel in monitoringEventGroup.GetAllCheckBoxes())
                {
                    // Checkboxes without a transmitter event in ExtraData are left unchanged and
                    // not counted.
                    if (!(checkableListItemModel.ExtraData is TransmitterMonitoringEventModel transmitterMonitoringEventModel))
                    {
                        continue;
                    }
                    var controlName = _monitoringHelper.GetMonitoringEventControlName(transmitterMonitoringEventModel, false, out var visible);
                    var monitoringGroupType = transmitterMonitoringEventModel.MonitoringGroupType;
                    // Backup and dual-path events stay visible only on dual-SIM devices, whatever
                    // the helper reported.
                    if (monitoringGroupType == MonitoringGroupType.Backup || monitoringGroupType == MonitoringGroupType.DualPath)
                    {
                        visible &= _context.ObservableDevice.IsDualSim;
                    }
                    checkableListItemModel.Text = controlName;
                    checkableListItemModel.IsVisibleExpanded = visible;
                    checkableListItemModel.IsVisible = visible;
                    // Reruns the item's own change action after its visibility is updated.
                    checkableListItemModel.ChangeStateAction?.Invoke();
                    if (visible)
                    {
                        visibleElementsCount++;
                    }
                }

                foreach (var monitoringEventSubGroup in monitoringEventGroup.GetAllSubGroups())
                {
                    monitoringEventSubGroup.ChangeStateAction?.Invoke();
                    // Every subgroup counts as visible, so a group holding any subgroup stays
                    // shown even if all its direct checkboxes are hidden.
                    visibleElementsCount++;
                }

                // Example: a group with three checkboxes, all hidden, and no subgroups has a count
                // of 0 and is hidden; one visible checkbox makes it 1 and shows it.
                monitoringEventGroup.IsVisibleExpanded = visibleElementsCount > 0;
            }
        }

        /// <summary>
        /// Refreshes the tree before leaving the screen and never blocks navigation.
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
        /// Opens the key dialog and waits for its string result; null comes back when no key is
        /// returned.
        /// </summary>
        private async void AddEncryptionKey()
        {
            var inputModel = new AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel()
            {
                HexMaxSize = _valnotecEncryptionKeyMaxLength,
                IsHexCheckedVisible = false
            };
            var viewModel = Mvx.IoCProvider.IoCConstruct<AddEncryptionKeyDialogViewModel>();
            viewModel.Title = Type == MonitoringType.Sms ? Resource.SmsEncryptionKey : Resource.TcpEncryptionKey;
            var result = await _navigationService.Navigate<AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel, string>(viewModel, inputModel);
            // A null result keeps the earlier key; if there was none, the selection goes back to
            // Factory so Custom is not shown without a key.
            EncryptionKeyValue = result ?? EncryptionKeyValue;
            if (result == null && string.IsNullOrEmpty(EncryptionKeyValue))
            {
                EncryptionKey.SelectedItem = Resource.Factory;
            }
        }

        /// <summary>
        /// Adds this screen's matches under a header with its Title, searching dual-path, security
        /// and events groups in that order.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (!IsShown)
            {
                return;
            }
            var searchedElementsGroup = new SearchedElementsGroup()
            {
                Header = Title
            };
            SearchAssistant.AddGroup(this, _dualPathGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _securityGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _eventsGroup, searchedElementsGroup, message.SearchText);
            message.SearchElementsGroups.Add(searchedElementsGroup);
        }

        /// <summary>
        /// Rebuilds the event tree from the device for a new configuration; subclasses set
        /// Initializing around this call while they load their own values.
        /// </summary>
        protected virtual void Initialize(NewConfigurationMessage message)
        {
            IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;
            // Only installers without advanced installer support get a read-only tree; other users
            // can edit.
            IsReadOnly = IsInstallerMode && !_context.CurrentContext.Properties.Support.AdvancedInstaller;
            // The security group, with the encryption key, is hidden from installers.
            SecurityGroup.IsVisible = !IsInstallerMode;

            // Cleared first so a new configuration replaces the old tree instead of adding to it.
            EventsGroup.Items.Clear();
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                var mainGroup = new MonitoringGroupListItemModel()
                {
                    Id = monitoringEventGroup.Id,
                    Text = monitoringEventGroup.Name,
                    Info = monitoringEventGroup.Description,
                    IsReadOnly = IsReadOnly,
                    IsInactive = IsReadOnly,
                };
                AddSubGroupsAndEvents(mainGroup, monitoringEventGroup);
                // Groups that ended up with no subgroups or events are left out of the screen.
                if (mainGroup.Items.Count > 0)
                {
                    // Wiring actions only after all children exist lets them span the whole
                    // subtree; toggle texts are then set from the loaded states.
                    mainGroup.CreateSubItemsActions();
                    foreach (var monitoringEventSubGroup in mainGroup.GetAllSubGroups())
                    {
                        monitoringEventSubGroup.UpdateToggleText();
                    }
                    EventsGroup.Items.Add(mainGroup);
                }
            }
        }

        /// <summary>
        /// Recursively copies subgroups depth-first and then adds a checkbox per transmitter event,
        /// attaching only subgroups that received items.
        /// </summary>
        private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel monitoringEventGroup)
        {
            foreach (var monitoringEventSubGroup in monitoringEventGroup.SubGroups)
            {
                var newSubGroup = new MonitoringGroupListItemModel()
                {
                    Id = monitoringEventSubGroup.Id,
                    Text = monitoringEventSubGroup.Name,
                    Parent = mainGroup,
                    IsReadOnly = IsReadOnly,
                    IsInactive = IsReadOnly,
                };
                AddSubGroupsAndEvents(newSubGroup, monitoringEventSubGroup);
                // A checked subgroup marks its parent checked without firing actions, so the state
                // propagates upward as the recursion unwinds.
                if (newSubGroup.CheckedObservable)
                {
                    (newSubGroup.Parent as MonitoringGroupListItemModel)?.SetCheckedWithNoActions(newSubGroup.CheckedObservable);
                }
                if (newSubGroup.Items.Count > 0)
                {
                    mainGroup.Items.Add(newSubGroup);
                }
            }
            foreach (var monitoringEventModelBase in monitoringEventGroup.MonitoringEvents)
            {
                // Events that are not transmitter events or not monitoring events get no checkbox,
                // so SynchronizeEvents never writes to them.
                if (!(monitoringEventModelBase is TransmitterMonitoringEventModel transmitterMonitoringEventModel) || !monitoringEventModelBase.IsMonitoringEvent)
                {
                    continue;
                }
                var checkableList = new CheckableListItemModel()
                {
                    Id = monitoringEventModelBase.DeviceEvent.Id,
                    Text = monitoringEventModelBase.Name,
                    Parent = mainGroup,
                    ExtraData = monitoringEventModelBase,
                    IsReadOnly = IsReadOnly,
                    IsInactive = IsReadOnly,
                    CheckedObservable = IsEventSelected(transmitterMonitoringEventModel)
                };
                // Any checked event marks its direct parent checked, again without firing actions.
                if (checkableList.CheckedObservable)
                {
                    (checkableList.Parent as MonitoringGroupListItemModel)?.SetCheckedWithNoActions(checkableList.CheckedObservable);
                }
                var controlName = _monitoringHelper.GetMonitoringEventControlName(monitoringEventModelBase, false, out var visible);
                checkableList.Text = controlName;
                // Only the expanded visibility is set here; UpdateGroupsVisibility later also sets
                // IsVisible and applies the dual-SIM rule.
                checkableList.IsVisibleExpanded = visible;
                mainGroup.Items.Add(checkableList);
            }
        }

        /// <summary>
        /// Writes the UI state back to the event models: each checkbox's checked value goes to the
        /// subclass's SetEvent, visible or not.
        /// </summary>
        public void SynchronizeEvents()
        {
            foreach (var monitoringEventGroup in EventsGroup.Items.OfType<MonitoringGroupListItemModel>())
            {
                foreach (var checkableListItemModel in monitoringEventGroup.GetAllCheckBoxes())
                {
                    var isSelected = checkableListItemModel.CheckedObservable;
                    var monitoringEvent = checkableListItemModel.ExtraData as TransmitterMonitoringEventModel;
                    PrepareEvent(monitoringEvent, isSelected);
                }
            }
        }

        private void PrepareEvent(TransmitterMonitoringEventModel monitoringEvent, bool isSelected)
        {
            // Null when a checkbox's ExtraData is not a transmitter event; such entries are
            // skipped.
            if (monitoringEvent == null)
            {
                return;
            }
            var setMonitoringEventModel = new SetMonitoringEventModel
            {
                MonitoringEventModel = monitoringEvent,
                IsSelected = isSelected
            };
            SetEvent(setMonitoringEventModel);
        }

        /// <summary>
        /// Subclasses supply how an event's selection is read and written, and which monitoring
        /// type they represent.
        /// </summary>
        protected abstract Func<TransmitterMonitoringEventModel, bool> IsEventSelected { get; }
        protected abstract Action<SetMonitoringEventModel> SetEvent { get; }
        protected abstract MonitoringType Type { get; }
        #endregion
    }
}
