/*
 * Backs the settings screen for one cellular network profile of a transmitter. It builds list
 * items for the primary and backup servers, the APN credentials, optional DNS entries and the
 * profile name. The ChangeStateAction callbacks copy edits into the shared _channel and Profile
 * objects. Messenger subscriptions drive validation, dual path switching and clearing the channel
 * from the memory map. The constructor calls neither InitializeGroups nor AddActions, so a derived
 * class has to call them before the lists show rows or edits reach _channel; derived classes also
 * supply Initialize, UpdateContext and the device-level ClearChannelFromMap.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using GaltaLio.DataContext;
using GaltaLio.Domain.Builder;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels;
using MvvmCross.Plugin.Messenger;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class CellularNetworkProfileTransmitterBaseViewModel : ProfileTransmitterBaseViewModel, IContextUpdater, IConnectionChannel, ISearchViewModel
    {
        /// <summary>
        /// Each group's Items list is assigned in InitializeGroups, not here, so the groups start
        /// without child rows.
        /// </summary>
        protected GroupListItemModel _serverGroup;
        protected readonly HeaderListItemModel _primaryServerGroup;
        protected readonly TextListItemModel _primaryAddress;
        protected readonly TextNumericPortListItemModel _primaryPortNumber;
        protected readonly HeaderListItemModel _primaryApnGroup;
        protected readonly TextListItemModel _primaryApnName;
        protected readonly TextListItemModel _primaryApnUserId;
        protected readonly TextListItemModel _networkParameterDns1;
        protected readonly TextListItemModel _networkParameterDns2;
        protected readonly PasswordTextListItemModel _primaryApnUserPassword;
        protected readonly CheckableListItemModel _backupServerGroup;
        protected readonly TextListItemModel _backupAddress;
        protected readonly TextNumericPortListItemModel _backupPortNumber;

        protected GroupListItemModel _profileGroup;
        protected readonly TextListItemModel _profileName;

        protected ConnectionChannelProfileObservable _profile;
        /// <summary>
        /// Validate and Search skip this profile while it is false.
        /// </summary>
        private bool _isShown;

        /// <summary>
        /// The primary and backup callbacks write user edits here; ServerAddress reads the primary
        /// server from it.
        /// </summary>
        protected CellularNetworkChannel _channel;
        /// <summary>
        /// Set only by DualPathChanged; when true, ViewAppearing keeps the backup server switched
        /// off whatever the checkbox says.
        /// </summary>
        protected bool _isDualPath;

        protected readonly IDataContext _context;
        protected readonly IMemoryMapService _memoryMapService;

        protected abstract void ClearChannelFromMap(IDevice device);

        public abstract void UpdateContext(IDevice device, bool validates = true);

        public abstract void Initialize(ConnectionChannelProfileObservable profile);

        public GroupListItemModel ServerGroup
        {
            get { return _serverGroup; }
            set { SetProperty(ref _serverGroup, value); }
        }

        public GroupListItemModel ProfileGroup
        {
            get { return _profileGroup; }
            set { SetProperty(ref _profileGroup, value); }
        }

        public ConnectionChannelProfileObservable Profile
        {
            get { return _profile; }
            set { SetProperty(ref _profile, value); }
        }

        public bool IsShown
        {
            get { return _isShown; }
            set { SetProperty(ref _isShown, value); }
        }

        /// <summary>
        /// Yields "host:port" only when both parts are present, so Address "gw" with Port "5000"
        /// gives "gw:5000", and an empty port gives an empty string rather than "gw:".
        /// </summary>
        public string ServerAddress => string.IsNullOrEmpty(_channel?.PrimaryServer?.Address) ||
                                       string.IsNullOrEmpty(_channel?.PrimaryServer?.Port)
            ? string.Empty
            : $"{_channel.PrimaryServer.Address}:{_channel.PrimaryServer.Port}";

        public override string Title
        {
            get => Profile.DisplayName;
            // The setter ignores its value, so the title always follows the profile's display
            // name.
            set { }
        }

        public ChannelType ChannelType => ChannelType.CellularNetwork;

        public CellularNetworkProfileTransmitterBaseViewModel(IDataContext context,
            IMemoryMapService memoryMapService)
        {
            _serverGroup = new GroupListItemModel {Text = Resource.Servers};
            _primaryServerGroup = new HeaderListItemModel {Text = Resource.PrimaryServer};

            _primaryAddress = new TextListItemModel(31)
            {
                Text = Resource.Address, ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };

            _primaryApnGroup = new HeaderListItemModel {Text = Resource.APNParameters};
            _primaryApnName = new TextListItemModel(31) {Text = Resource.APN, Hint = Resource.APNNameHint};
            _primaryApnUserId = new TextListItemModel(31) {Text = Resource.UserId, Hint = Resource.APNUserIdHint};

            _networkParameterDns1 = new TextListItemModel(15) {Text = Resource.DNS1, Hint = Resource.DNS1Hint};
            _networkParameterDns2 = new TextListItemModel(15) {Text = Resource.DNS2, Hint = Resource.DNS2Hint};

            _backupServerGroup = new CheckableListItemModel {Text = Resource.BackupServer};

            _backupAddress = new TextListItemModel(31)
            {
                Text = Resource.Address, ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };

            _profileGroup = new GroupListItemModel {Text = Resource.ProfileSettings};

            _profileName = new TextListItemModel(31)
            {
                Text = Resource.Name, ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.EnterName
            };

            _context = context;
            _memoryMapService = memoryMapService;
            _channel = new CellularNetworkChannel();
            _profile = new ConnectionChannelProfileObservable();

            _primaryApnUserPassword = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserPassword, CanPeek = true, IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _primaryPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port, ValueRegexAction = Functions.IsValidPort, Hint = Resource.PortNumberHint
            };
            _backupPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port, ValueRegexAction = Functions.IsValidPort, Hint = Resource.PortNumberHint
            };
            
            // The tokens are kept in _subscriptionTokens because an MvvmCross subscription lasts
            // only as long as its token is referenced.
            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));
            _subscriptionTokens.Add(_messenger.Subscribe<DualPathChangedMessage>(DualPathChanged));
        }

        /// <summary>
        /// Replaces every Items list instead of appending, so calling it again does not duplicate
        /// rows; it needs _context.CurrentContext to be set.
        /// </summary>
        protected virtual void InitializeGroups()
        {
            _primaryApnGroup.Items = new List<ListItemModel>
                {_primaryApnName, _primaryApnUserId, _primaryApnUserPassword};
            // DNS rows go into the APN group only when the current device context reports DNS
            // support.
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _primaryApnGroup.Items.Add(_networkParameterDns1);
                _primaryApnGroup.Items.Add(_networkParameterDns2);
            }

            _primaryServerGroup.Items = new List<ListItemModel> {_primaryAddress, _primaryPortNumber};
            _backupServerGroup.Items = new List<ListItemModel> { _backupAddress, _backupPortNumber };
            // This order sets the on-screen order: primary server, then the backup checkbox with
            // its rows, then the APN parameters.
            _serverGroup.Items = new List<ListItemModel> {_primaryServerGroup, _backupServerGroup, _primaryApnGroup };
        }

        /// <summary>
        /// Each callback runs when its item changes and pushes the item's value into Profile or
        /// _channel; a null target is skipped silently.
        /// </summary>
        protected virtual void AddActions()
        {
            _profileName.ChangeStateAction = () =>
            {
                if (Profile != null)
                {
                    Profile.Name = _profileName.Value;
                }
            };

            // The checkbox both shows or hides the backup rows and sets the channel's backup
            // active flag through SetBackupServerParamsVisibility.
            _backupServerGroup.ChangeStateAction = () =>
            {
                SetBackupServerParamsVisibility(_backupServerGroup.Checked);
            };

            _primaryAddress.ChangeStateAction = () =>
            {
                if (_channel?.PrimaryServer != null)
                {
                    _channel.PrimaryServer.Address = _primaryAddress.Value;
                }

                // ServerAddress is computed from the primary server, so both primary callbacks
                // raise it. The backup callbacks do not need to.
                RaisePropertyChanged(() => ServerAddress);
            };
            _primaryPortNumber.ChangeStateAction = () =>
            {
                if (_channel?.PrimaryServer != null)
                {
                    _channel.PrimaryServer.Port = _primaryPortNumber.Value;
                }

                RaisePropertyChanged(() => ServerAddress);
            };

            _backupAddress.ChangeStateAction = () =>
            {
                if (_channel?.BackupServer != null)
                {
                    _channel.BackupServer.Address = _backupAddress.Value;
                }
            };

            _backupPortNumber.ChangeStateAction = () =>
            {
                if (_channel?.BackupServer != null)
                {
                    _channel.BackupServer.Port = _backupPortNumber.Value;
                }
            };
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();
            
            var isDualSim = _context.ObservableDevice.IsDualSim;
            // A dual SIM device labels the two server groups with the SIM template filled with
            // SIM1 and SIM2. Otherwise the primary and backup templates are used with the
            // placeholder removed.
            if (isDualSim)
            {
                _primaryServerGroup.Text =
                    Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM1 : string.Empty);
                _backupServerGroup.Text =
                    Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM2 : string.Empty);
            }
            else
            {
                _primaryServerGroup.Text =
                    Resource.PrimaryServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM1})" : string.Empty);
                _backupServerGroup.Text =
                    Resource.BackupServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM2})" : string.Empty);
            }
            
            // Reapplied on every appearance so the backup rows and the channel's backup active
            // flag match the checkbox state, and stay off in dual path mode.
            SetBackupServerParamsVisibility(_backupServerGroup.Checked && !_isDualPath);
        }

        /// <summary>
        /// The checkbox's Checked state is never changed here, so leaving dual path mode brings
        /// back the backup rows the user had before.
        /// </summary>
        protected void DualPathChanged(DualPathChangedMessage message)
        {
            _isDualPath = message.IsDualPathSelected;

            // Leaving dual path shows the checkbox and then applies its state to the rows.
            // Entering dual path turns the backup rows and flag off before hiding the checkbox.
            if (!_isDualPath)
            {
                _backupServerGroup.IsVisible = !_isDualPath;
                SetBackupServerParamsVisibility(_backupServerGroup.Checked);
            }
            else
            {
                SetBackupServerParamsVisibility(!_isDualPath);
                _backupServerGroup.IsVisible = !_isDualPath;
            }

            // The sender decides whether the change is written back into the current device
            // context right away.
            if (message.UpdateContext)
            {
                UpdateContext(_context.CurrentContext);
            }
        }

        /// <summary>
        /// Keeps three things in step: row visibility, and the backup server's IsActive flag on the
        /// channel, which goes with them when a channel exists.
        /// </summary>
        private void SetBackupServerParamsVisibility(bool isBackupServer)
        {
            if (_channel != null)
                _channel.BackupServer.IsActive = isBackupServer;
            _backupAddress.IsVisible = isBackupServer;
            _backupPortNumber.IsVisible = isBackupServer;
        }

        /// <summary>
        /// Hidden profiles add no errors. Each failing field is reported with a breadcrumb path
        /// such as the cellular network label, then the profile name, then the server label, so the
        /// user can find it.
        /// </summary>
        protected virtual void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                ValidatorAssistant.AddIfWrong(message, _primaryAddress, $"{Resource.CellularNetwork} -> {Profile.DisplayName} -> {Resource.PrimaryServer}", this);
                ValidatorAssistant.AddIfWrong(message, _primaryPortNumber, $"{Resource.CellularNetwork} -> {Profile.DisplayName} -> {Resource.PrimaryServer}", this);
                ValidatorAssistant.AddIfWrong(message, _backupAddress, $"{Resource.CellularNetwork} -> {Profile.DisplayName} -> {Resource.BackupServer}", this);
                ValidatorAssistant.AddIfWrong(message, _backupPortNumber, $"{Resource.CellularNetwork} -> {Profile.DisplayName} -> {Resource.BackupServer}", this);
            }
        }
		
        /// <summary>
        /// Called for every ClearChannelFromMapMessage and acts only when the message lists the
        /// cellular network type; a null list compares as not true and does nothing.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true)
            {
                ClearChannelFromMap(message.Device);
            }
        }

        /// <summary>
        /// Marks the profile inactive by writing an empty string into the operator codes parameter
        /// at this profile's index in the device configuration.
        /// </summary>
        public override void SetInactive(IDevice device)
        {
            var profileIndex = Profile.Index;
            _memoryMapService.SetParam<TransmitterProfileOperatorsCodes>(device.Config, string.Empty,
                profileIndex);
        }

        /// <summary>
        /// Only a shown profile takes part in search; its profile settings and server groups are
        /// matched against the text and labelled with the profile's display name.
        /// </summary>
        public override void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            if (IsShown)
            {
                SearchAssistant.AddGroup(sender, _profileGroup, searchedElementGroup, message.SearchText, Profile.DisplayName, this);
                SearchAssistant.AddGroup(sender, _serverGroup, searchedElementGroup, message.SearchText, Profile.DisplayName, this);
            }
        }
    }
}
