/*
 * Backs a dialog for choosing which connection channels (Ethernet, Wi-Fi, cellular, SMS) a device
 * uses and in what priority order. Two channel collections are kept: a committed one, which
 * Initialize points at the device's monitoring channels when a new configuration arrives, and a
 * working copy edited while the dialog is open. ViewAppearing rebuilds the working copy from
 * clones of the committed channels and syncs the checkboxes. Checkbox callbacks add or remove
 * channels through ChangeChannelState, and reordering the list rewrites priorities. SaveCommand
 * copies the working copy back and announces the change.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.ListModels.Checkable;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using AppCoreToolkit;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Linq;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class ConnectionChannelsBaseViewModel : BaseDialogViewModel, IContextUpdater
    {
        #region Fields

        /// <summary>
        /// One checkable row per channel type; each row's ChangeStateAction (set in AddActions)
        /// keeps the working copy in step with its Checked state.
        /// </summary>
        private readonly CheckableListItemModel _isEthernet = new TouchCheckableListItemModel {Text = Resource.Ethernet},
            _isWifi =new TouchCheckableListItemModel {Text = Resource.Wifi},
            _isGprsUmtsLte = new TouchCheckableListItemModel { Text = Resource.CellularNetwork},
            _isSms = new TouchCheckableListItemModel{Text = Resource.SmsMode};

        /// <summary>
        /// Holds the rows of the supported channel types; after SortChannels their order is the
        /// priority order.
        /// </summary>
        private GroupListItemModel _channelsGroup = new GroupListItemModel{Text = Resource.ChannelsByPriority};
        private bool _isInstallerMode;
        /// <summary>
        /// Working copy edited by the dialog; it stays null until ViewAppearing or Initialize runs.
        /// </summary>
        protected ObservableCollection<IChannel> _selectedChannels;
        /// <summary>
        /// Committed channels: empty after construction, then the device's MonitoringChannels once
        /// Initialize runs; SaveCommand refills it.
        /// </summary>
        protected ObservableCollection<IChannel> _selectedChannelsObservable;

        protected readonly IDataContext _context;
        protected readonly IMemoryMapService _memoryMapService;
        /// <summary>
        /// Number of rows InitializeGroups added; RefreshPriorities compares it with the row count
        /// to skip half-finished reorders.
        /// </summary>
        protected int _channelsCount;
        /// <summary>
        /// When true, checkbox callbacks do nothing, so Initialize can set Checked flags without
        /// re-entering ChangeChannelState.
        /// </summary>
        protected bool _noActions;

        #endregion

        #region Properties

        public GroupListItemModel ChannelsGroup
        {
            get => _channelsGroup;
            set
            {
                SetProperty(ref _channelsGroup, value);
            }
        }

        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set
            {
                SetProperty(ref _isInstallerMode, value);
            }
        }

        public DeviceProperties DeviceProperties { get; set; }

        protected IReadOnlyCollection<ChannelType> AllChannelTypes { get; set; }
        
        #endregion
        
        #region Initialize And Override

        public ConnectionChannelsBaseViewModel(
                IDataContext context,
                IMemoryMapService memoryMapService
                )
        {
            _context = context;
            _memoryMapService = memoryMapService;

            _selectedChannelsObservable = new ObservableCollection<IChannel>();

            Title = Resource.ChannelsByPriority;
            // Every ChannelType value, used by ViewAppearing to sync each checkbox and by
            // ClearUnusedChannelsFromMap to find unselected types.
            AllChannelTypes = Enum.GetValues(typeof(ChannelType)).Cast<ChannelType>().ToList().AsReadOnly();
            AddActions();
            // Reads _context.CurrentContext, so a current context must exist when this view model
            // is built.
            InitializeGroups();

            // Strong references keep these handlers alive; the tokens are stored so the
            // subscriptions can be disposed later.
            _subscriptionTokens.Add(
                _messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(
                _messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
        }

        #endregion
        
        #region Commands

        /// <summary>
        /// Команда изменения каналов связи
        /// </summary>
        public async void SaveCommand()
        {
            // Replaces the committed contents with the edited channels; until this runs, edits
            // touch only the clones in _selectedChannels.
            _selectedChannelsObservable.Clear();
            foreach (var channel1 in _selectedChannels)
            {
                _selectedChannelsObservable.Add(channel1);
            }
            _messenger.Publish(new ConnectionChannelsChangedMessage(this));
            await CloseCommand();
        }
        
        #endregion
        
        public override void ViewAppearing()
        {
            // Rows are rebuilt on every appearance so they follow the current device's support
            // flags.
            base.ViewAppearing();
            InitializeGroups();

            _selectedChannels = new ObservableCollection<IChannel>();
            foreach (var channel1 in _selectedChannelsObservable)
            {
                // Only channels with a positive priority count as selected; cloning keeps dialog
                // edits away from the committed objects until SaveCommand.
                if (channel1.Priority > 0)
                    _selectedChannels.Add((IChannel)channel1.Clone());
            }

            // For each type, checks its row and ensures a channel exists if one is selected,
            // otherwise unchecks it. For example, with only Ethernet selected, Ethernet is
            // checked, Wi-Fi unchecked, and no duplicate Ethernet channel is added.
            foreach (var channelType in AllChannelTypes)
            {
                var value = _selectedChannels.Count(e => e.Type == channelType) > 0;
                ChangeChannelState(channelType, value);
            }

            // Without priority support the rows keep their fixed order and no reorder handler is
            // attached.
            if (_context.CurrentContext.Properties.Support.ChannelPriorities)
                SortChannels();
        }


        private void AddActions()
        {
            _isWifi.ChangeStateAction = () =>
            {
                if (_noActions) return;
                ChangeChannelState(ChannelType.Wifi, _isWifi.Checked);
            };
            _isEthernet.ChangeStateAction = () =>
            {
                if (_noActions) return;
                ChangeChannelState(ChannelType.Ethernet, _isEthernet.Checked);
            };
            _isSms.ChangeStateAction = () =>
            {
                
                if (_noActions) return;
                ChangeChannelState(ChannelType.Sms, _isSms.Checked);
            };
            _isGprsUmtsLte.ChangeStateAction = () =>
            {
                if (_noActions) return;
                ChangeChannelState(ChannelType.CellularNetwork, _isGprsUmtsLte.Checked);
            };
        }

        /// <summary>
        /// A priority of 0 means "take it from the row position": with all four types supported,
        /// SMS is row 3 and gets priority 4. If the row is not in the group, IndexOf gives -1 and
        /// the priority becomes 0.
        /// </summary>
        private void AddChannel(ChannelType type, byte priority = 0)
        {
            IChannel channel = null;
            int index;

            switch (type)
            {
                case ChannelType.Ethernet:
                    // Ethernet and Wi-Fi are exclusive here: checking one clears the other's
                    // checkbox.
                    _isEthernet.Checked = true;
                    _isWifi.Checked = false;

                    index = _channelsGroup.Items.ToList().IndexOf(_isEthernet);
                    channel = new EthernetChannel
                    {
                        Priority = priority > 0 ? priority : (byte)(index + 1)
                    };
                    break;
                case ChannelType.Wifi:
                    _isWifi.Checked = true;
                    _isEthernet.Checked = false;

                    index= _channelsGroup.Items.ToList().IndexOf(_isWifi);
                    channel = new WifiChannel
                    {
                        Priority = priority > 0 ? priority : (byte)(index + 1)
                    };
                    break;
                case ChannelType.CellularNetwork:
                    _isGprsUmtsLte.Checked = true;

                    index = _channelsGroup.Items.ToList().IndexOf(_isGprsUmtsLte);
                    channel = new CellularNetworkChannel
                    {
                        Priority = priority > 0 ? priority : (byte)(index + 1)
                    };
                    break;
                case ChannelType.Sms:
                    _isSms.Checked = true;

                    index = _channelsGroup.Items.ToList().IndexOf(_isSms);
                    channel = new SmsModeChannel()
                    {
                        Priority = priority > 0 ? priority : (byte)(index + 1)
                    };
                    break;
            }
            
            // Guards against a second channel of the same type; the checkbox is still set above
            // even when nothing is added.
            if (_selectedChannels.Count(e => e.Type == type) == 0)
                _selectedChannels.Add(channel);
        }

        private void ChangeChannelState(ChannelType type, bool value)
        {
            if (value)
                AddChannel(type);
            else
                RemoveChannel(type);
        }

        /// <summary>
        /// Publishes the channel types that are not selected; before the working copy exists, every
        /// type is reported.
        /// </summary>
        public void ClearUnusedChannelsFromMap(IDevice device)
        {
            IEnumerable<ChannelType> unusedChannelKeys;

            if (_selectedChannels == null)
                unusedChannelKeys = AllChannelTypes;
            else
                unusedChannelKeys = AllChannelTypes.Except(_selectedChannels.Select(e =>e.Type));

            _messenger.Publish(
                new ClearChannelFromMapMessage(this, device, unusedChannelKeys));
        }

        /// <summary>
        /// Returns int.MaxValue for unselected rows so OrderBy puts them after all selected ones;
        /// because OrderBy is stable, unselected rows keep their group order.
        /// </summary>
        private int GetPriority(ListItemModel listItemModel)
        {
            var priority = int.MaxValue;

            if (listItemModel.Equals(_isEthernet))
            {
                var channel = _selectedChannels.FirstOrDefault(e => e.Type == ChannelType.Ethernet);
                priority = channel?.Priority ?? int.MaxValue;

            }

            if (listItemModel.Equals(_isWifi))
            {
                var channel = _selectedChannels.FirstOrDefault(e => e.Type == ChannelType.Wifi);
                priority = channel?.Priority ?? int.MaxValue;
            }

            if (listItemModel.Equals(_isGprsUmtsLte))
            {
                var gsmChannel = _selectedChannels.FirstOrDefault(e => e.Type == ChannelType.CellularNetwork);
                priority = gsmChannel?.Priority ?? int.MaxValue;
            }

            if (listItemModel.Equals(_isSms))
            {
                var channel = _selectedChannels.FirstOrDefault(e => e.Type == ChannelType.Sms);
                priority = channel?.Priority ?? int.MaxValue;
            }

            return priority;
        }

        private void Initialize(NewConfigurationMessage message)
        {
            DeviceProperties = _context.CurrentContext.Properties;

            // Later calls to SaveCommand and ViewAppearing read and write this collection.
            _selectedChannelsObservable = _context.ObservableDevice.MonitoringChannels;

            _selectedChannels = new ObservableCollection<IChannel>();

            // Suppresses checkbox callbacks while AddChannel sets Checked flags, then restores
            // them. Passing the stored priority keeps the device's order instead of the row
            // position.
            _noActions = true;
            foreach (var channel in _context.ObservableDevice.MonitoringChannels)
            {
                if (channel.Priority > 0)
                { 
                    AddChannel(channel.Type, channel.Priority);
                }
            }

            _noActions = false;
        }

        private void InitializeGroups()
        {
            // Rows are always added in the order Ethernet, Wi-Fi, cellular, SMS, filtered by the
            // support flags. The new collection has no CollectionChanged handler until
            // SortChannels attaches one.
            var s = _context.CurrentContext.Properties.Support;
            ChannelsGroup.Items = new ObservableCollection<ListItemModel>();

            _channelsCount = 0;
            if (s.Ethernet)
            {
                ++_channelsCount;
                ChannelsGroup.Items.Add(_isEthernet);
            }

            if (s.Wifi)
            {
                ++_channelsCount;
                ChannelsGroup.Items.Add(_isWifi);
            }

            if (s.CellularNetwork)
            {
                ++_channelsCount;
                ChannelsGroup.Items.Add(_isGprsUmtsLte);
            }

            if (s.SmsMode)
            {
                ++_channelsCount;
                ChannelsGroup.Items.Add(_isSms);
            }
        }

        /// <summary>
        /// Handles row reorders. While a move is half done the count differs from _channelsCount
        /// and nothing changes. Once it matches, each selected channel gets its row position plus
        /// one; for example, rows Cellular, Ethernet, Wi-Fi give cellular 1 and Ethernet 2.
        /// </summary>
        private void RefreshPriorities(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (_channelsGroup.Items.Count != _channelsCount)
                return;

            foreach (var selectedChannel in _selectedChannels)
            {
                switch (selectedChannel.Type)
                {
                    case ChannelType.Ethernet:
                        var index = _channelsGroup.Items.ToList().IndexOf(_isEthernet);
                        selectedChannel.Priority = (byte)(index+1);
                        break;
                    case ChannelType.Wifi:
                        index = _channelsGroup.Items.ToList().IndexOf(_isWifi);
                        selectedChannel.Priority = (byte)(index+1);
                        break;
                    case ChannelType.CellularNetwork:
                        index = _channelsGroup.Items.ToList().IndexOf(_isGprsUmtsLte);
                        selectedChannel.Priority = (byte)(index+1);
                        break;
                    case ChannelType.Sms:
                        index = _channelsGroup.Items.ToList().IndexOf(_isSms);
                        selectedChannel.Priority = (byte)(index+1);
                        break;
                }
            }
        }
        
        private void RemoveChannel(ChannelType type)
        {
            // SingleOrDefault throws if two channels share the type, so at most one channel per
            // type must be in the working copy.
            var channel = _selectedChannels.SingleOrDefault(e => e.Type == type);

            if (channel != null)
                _selectedChannels.Remove(channel);

            // The checkbox is cleared even when no channel of that type was found.
            switch (type)
            {
                case ChannelType.Ethernet:
                    _isEthernet.Checked = false;
                    break;
                case ChannelType.Wifi:
                    _isWifi.Checked = false;
                    break;
                case ChannelType.CellularNetwork:
                    _isGprsUmtsLte.Checked = false;
                    break;
                case ChannelType.Sms:
                    _isSms.Checked = false;
                    break;
            }
        }

        /// <summary>
        /// Adds this dialog's matches for the search text to the message as one group headed by the
        /// dialog title.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var groups = new SearchedElementsGroup
            {
                Header = Title,
            };

            SearchAssistant.AddGroup(
                this,
                _channelsGroup,
                groups,
                message.SearchText);

            message.SearchElementsGroups.Add(groups);
        }

        private void SortChannels()
        {
            // Orders rows by current channel priority, then attaches the handler so later user
            // moves renumber priorities.
            var list = new ObservableCollection<ListItemModel>(ChannelsGroup.Items.OrderBy(GetPriority));
            list.CollectionChanged +=RefreshPriorities;

            ChannelsGroup.Items = list;

            // Called once directly so priorities become consecutive from 1 in row order, even if
            // the stored values had gaps.
            RefreshPriorities(this, null);
        }

        public async void ShowWirelessSettingsDialog()
        {
            // Builds the wireless settings dialog through the IoC container, which resolves its
            // constructor dependencies, and opens it.
            var vm = Mvx.IoCProvider.IoCConstruct<SavingWirelessSettingsDialogViewModel>();

            await _navigationService.Navigate(vm, true);
        }

        #region IContextUpdater

        public abstract void UpdateContext(IDevice device, bool validates = true);

        protected abstract ByteParam GetChannelParam(GaltaLio.Domain.MemoryMap.Config config, ChannelType type);

        #endregion
    }
}
