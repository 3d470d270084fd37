/*
 * Backs the editor for one SMS-mode transmitter profile: it holds the profile-name field and the
 * primary-server phone-number field, groups them for display and search, and clears or deactivates
 * the profile's entries in the device memory map. Editing a field runs its ChangeStateAction,
 * which copies the new value into the profile or the shared SmsModeChannel. Messenger
 * subscriptions made in the constructor route validate and clear-channel requests to this
 * instance. Subclasses must call InitializeGroups and AddActions themselves, because the
 * constructor here does not.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Device;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using GaltaLio.Domain.ConnectionChannel;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Resources;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Most of the work, including validation, search and clearing, happens only while IsShown is
    /// true, so a hidden profile adds no errors or search hits.
    /// </summary>
    public abstract class SmsModeProfileTransmitterBaseViewModel : ProfileTransmitterBaseViewModel, IContextUpdater, IConnectionChannel, ISearchViewModel
    {
        protected GroupListItemModel _serverGroup = new GroupListItemModel { Text = Resource.Server };
        protected readonly HeaderListItemModel _primaryServerGroup = new HeaderListItemModel { Text = Resource.PrimaryServer };
        protected readonly PhoneNumberListItemModel _primaryServerPhoneNumber = new PhoneNumberListItemModel(maxLength: 15)
        { Text = Resource.PhoneNumber, ErrorMessage = Resource.InvalidDataFormat };

        protected GroupListItemModel _profileGroup = new GroupListItemModel { Text = Resource.ProfileSettings };
        protected readonly TextListItemModel _profileName = new TextListItemModel(maxLength: 31)
        { Text = Resource.Name, ValueRegexAction = Functions.IsValidBasicText, Hint = Resource.EnterName };

        protected readonly IMemoryMapService _memoryMapService;
        protected ConnectionChannelProfileObservable _profile;
        protected SmsModeChannel _channel;

        /// <summary>
        /// Gates Validate and Search here, and the subclass's UpdateContext, so that only a profile
        /// the user has shown takes part.
        /// </summary>
        private bool _isShown;

        protected readonly IDataContext _context;

        protected abstract void ClearChannelFromMap(IDevice device);
        public abstract void UpdateContext(IDevice device, bool validates = true);
        public abstract void Initialize(ConnectionChannelProfileObservable profile);

        public GroupListItemModel ServerGroup
        {
            get => _serverGroup;
            set => SetProperty(ref _serverGroup, value);
        }

        public GroupListItemModel ProfileGroup
        {
            get => _profileGroup;
            set => SetProperty(ref _profileGroup, value);
        }

        public ConnectionChannelProfileObservable Profile
        {
            get => _profile;
            set => SetProperty(ref _profile, value);
        }

        public bool IsShown
        {
            get => _isShown;
            set => SetProperty(ref _isShown, value);
        }

        public ChannelType ChannelType => ChannelType.Sms;
        /// <summary>
        /// Yields string.Empty when there is no channel, no primary server or no number, and never
        /// null. The phone-number change action raises a change notification for it.
        /// </summary>
        public string ServerAddress => string.IsNullOrEmpty(_channel?.PrimaryServer?.PhoneNumber) ? string.Empty : _channel?.PrimaryServer.PhoneNumber;

        /// <summary>
        /// The setter does nothing, so the title always follows the profile's display name.
        /// </summary>
        public override string Title { get => Profile.DisplayName; set { } }

        public SmsModeProfileTransmitterBaseViewModel(IDataContext context, IMemoryMapService memoryMapService)
        {
            _memoryMapService = memoryMapService;
            _context = context;

            // Starts with an empty channel and profile so the change actions and ServerAddress
            // have objects to work on before Initialize supplies the real profile.
            _channel = new SmsModeChannel();
            _profile = new ConnectionChannelProfileObservable();

            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));
        }

        protected virtual void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                // The field is checked against the non-empty phone rule only for this one call.
                // Afterwards it is left on the emptyable rule, so an empty number is accepted at
                // other times.
                _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;
                ValidatorAssistant.AddIfWrong(message, _primaryServerPhoneNumber, $"{Resource.SmsMode} -> {Profile.DisplayName} -> {Resource.PrimaryServer}", this);
                _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
            }
        }

        /// <summary>
        /// Builds the tree: the server group holds one header, and the header holds the
        /// phone-number field. Overrides must call this base version to keep it.
        /// </summary>
        protected virtual void InitializeGroups()
        {
            _primaryServerGroup.Items = new List<ListItemModel> { _primaryServerPhoneNumber };

            _serverGroup.Items = new List<ListItemModel> { _primaryServerGroup };
        }

        protected virtual void AddActions()
        {
            // The null check lets the name field be edited even before a profile is set.
            _profileName.ChangeStateAction = () => { if (Profile != null) Profile.Name = _profileName.Value; };

            _primaryServerPhoneNumber.ChangeStateAction = () =>
            {
                // The phone number is written into the channel only when a primary server exists.
                // The ServerAddress change notification is raised either way.
                if (_channel?.PrimaryServer != null)
                    _channel.PrimaryServer.PhoneNumber = _primaryServerPhoneNumber.Value;
                RaisePropertyChanged(() => ServerAddress);
            };
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            // Fills the template's {0} placeholder with an empty string, so the header shows no
            // server number or suffix.
            _primaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", string.Empty);
        }

        public override void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            if (IsShown)
            {
                // Both the profile group and the server group are searched, and every hit is
                // labelled with the profile's display name.
                SearchAssistant.AddGroup(sender, _profileGroup, searchedElementGroup, message.SearchText, Profile.DisplayName, this);
                SearchAssistant.AddGroup(sender, _serverGroup, searchedElementGroup, message.SearchText, Profile.DisplayName, this);
            }
        }

        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            // The comparison with true treats a null ChannelsToClear list as "not listed". The
            // device's map is cleared only when the list names the SMS channel type.
            if (message.ChannelsToClear?.Contains(ChannelType) == true)
                ClearChannelFromMap(message.Device);
        }

        public override void SetInactive(IDevice device)
        {
            var index = Profile.Index;
            // Marks the profile inactive by writing an empty string into its operator-codes
            // parameter at the profile's index.
            _memoryMapService.SetParam<TransmitterProfileOperatorsCodes>(device.Config, string.Empty, index);
        }
    }
}
