/*
 * Edits the cellular network connection channel of a transmitter configuration: the shared
 * connection settings (test period, primary and backup server retry behaviour, GPRS watchdog) and
 * the list of cellular connection profiles. A NewConfigurationMessage triggers Initialize, which
 * loads every control from the memory map through IMemoryMapService and then builds one child view
 * model per profile in the device's ConnectionChannelProfiles. UpdateContext walks the same
 * settings the other way, writing the control values back into a device config and letting each
 * profile view model write its own part. Add and remove commands keep the view model collections
 * and the device's profile list in step. ConnectionProfilesChangedMessage re-syncs the children
 * with that device list. Selection is split between a default-profile list and a custom-profile
 * list, and at most one of them has a non-negative index at a time.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using AppCore.Core.MessagesPattern.RequestResponse;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Core.Factories;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Profile;
using GaltaLio.Factories;
using GaltaLio.Services;
using GaltaLio.Utils;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using MvvmCross;
using MvvmCross.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels;
using GaltaLio.Models;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class CellularNetworkProfilesTransmitterViewModel : ProfilesTransmitterBaseViewModel, IConnectionChannel,
        IAddRemoveModel, IAddRemoveModelExtended, IContextUpdater
    {
        /// <summary>
        /// Holds the default profile view models; BuildAllProfiles and AddDefaultProfile put at
        /// least one entry here, and ViewAppearing and RemoveCommand fall back to its index 0.
        /// </summary>
        private ObservableCollection<CellularNetworkDefaultProfileTransmitterViewModel> _defaultProfileViewModels;
        public ObservableCollection<CellularNetworkDefaultProfileTransmitterViewModel> DefaultProfileViewModels
        {
            get => _defaultProfileViewModels;
            set => this.SetProperty(ref _defaultProfileViewModels, value);
        }

        /// <summary>
        /// Custom (non-default) profile view models. The collection instance is replaced in
        /// CreateObservableCollections and AddProfile, so handlers must be re-attached whenever it
        /// is swapped.
        /// </summary>
        private ObservableCollection<CellularNetworkProfileTransmitterViewModel> _profilesViewModels;
        public ObservableCollection<CellularNetworkProfileTransmitterViewModel> ProfilesViewModels
        {
            get => _profilesViewModels;
            set => this.SetProperty(ref _profilesViewModels, value);
        }
        private CellularNetworkProfileTransmitterBaseViewModel _selectedItem;
        public CellularNetworkProfileTransmitterBaseViewModel SelectedItem
        {
            get => _selectedItem;
            set => SetProperty(ref _selectedItem, value);
        }

        /// <summary>
        /// Selecting a custom profile clears the default-list selection. Example: setting 2 stores
        /// SavedIndex 2, then sets SelectedIndexDefaultProfile to -1. That setter does not call
        /// back, because -1 is not &gt;= 0, so there is no recursion.
        /// </summary>
        private int _selectedIndexProfile;
        public int SelectedIndexProfile
        {
            get => _selectedIndexProfile;
            set
            {
                SavedIndex = value;

                if (value >= 0)
                    SelectedIndexDefaultProfile = -1;

                SetProperty(ref _selectedIndexProfile, value);
            }
        }

        private int _selectedIndexDefaultProfile;
        /// <summary>
        /// Mirror of SelectedIndexProfile: a non-negative value resets the custom-list index to -1,
        /// which also writes -1 into SavedIndex through that setter.
        /// </summary>
        public int SelectedIndexDefaultProfile
        {
            get => _selectedIndexDefaultProfile;
            set
            {
                if (value >= 0)
                    SelectedIndexProfile = -1;

                SetProperty(ref _selectedIndexDefaultProfile, value);
            }
        }

        #region SelectorModels
        /// <summary>
        /// Each selector model below is created once in the constructor and reused across
        /// configurations. Initialize only reloads their values and UpdateContext reads them back.
        /// </summary>
        private readonly ComboBoxTimeItemModel _testEventsPeriod;

        private readonly HeaderListItemModel _connectionPrimaryServerGroup;
        private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts;
        private readonly SliderListItemModel _primaryNumberOfConnectionAttempts;
        private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer;
        private readonly HeaderListItemModel _connectionBackupServerGroup;
        private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts;
        private readonly SliderListItemModel _backupNumberOfConnectionAttempts;
        private readonly ComboBoxTimeItemModel _backupDisconnectAfter;
        /// <summary>
        /// Top-level group bound by the view and searched by Search. InitializeGroups fills it with
        /// the test period and the primary and backup server headers.
        /// </summary>
        private GroupListItemModel _connectionServerGroup;
        public GroupListItemModel ConnectionGroup
        {
            get => _connectionServerGroup;
            set => this.SetProperty(ref _connectionServerGroup, value);
        }

        /// <summary>
        /// The watchdog checkbox owns the reaction-time and reset items as its children;
        /// InitializeGroups attaches them.
        /// </summary>
        private readonly CheckableListItemModel _isGprsWatchdog;
        private readonly ComboBoxTimeItemModel _gprsReactAfterInactivityTime;
        private readonly CheckableListItemModel _resetDevice;
        private GroupListItemModel _linkControlServerGroup;
        public GroupListItemModel LinkControlGroup
        {
            get => _linkControlServerGroup;
            set => this.SetProperty(ref _linkControlServerGroup, value);
        }
        #endregion

        #region Searched
        /// <summary>
        /// Flags and indices below are set here (AddedItem, RemovedItem, SavedIndex) and read
        /// elsewhere through the add/remove interfaces this class implements.
        /// </summary>
        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; } = false;
        public int AddedEventSpecialIndex { get; }
        #endregion

        /// <summary>
        /// Visibility of this channel page. UpdateContext and Search do nothing while it is false,
        /// and new child view models copy it when they are created.
        /// </summary>
        private bool _isShown;
        public bool IsShown
        {
            get => _isShown;
            set
            {
                SetProperty(ref _isShown, value);

                // Pushes the flag to every default and custom profile so their own search and
                // update logic follows this page's visibility.
                _allProfiles.ToList().ForEach(p => p.IsShown = value);
            }
        }
        public ChannelType ChannelType => ChannelType.CellularNetwork;
        public override string Title => GaltaLio.Resources.Resource.CellularNetwork;
        /// <summary>
        /// Shows current custom profile count against the device limit; with 3 custom profiles and
        /// a limit of 8 the text ends in "3/8". ProfilesViewModels_CollectionChanged re-raises it
        /// on each list change.
        /// </summary>
        public string ProfilesHeader => $"{GaltaLio.Resources.Resource.Profiles}  {ProfilesViewModels.Count}/" +
            $"{_context.ObservableDevice.Counts.ConnectionChannelCustomProfiles}";

        /// <summary>
        /// Recomputed on every access, defaults first and then custom profiles, so it always
        /// reflects the current collections, including ones replaced in AddProfile.
        /// </summary>
        private IEnumerable<CellularNetworkProfileTransmitterBaseViewModel> _allProfiles =>
            DefaultProfileViewModels.Cast<CellularNetworkProfileTransmitterBaseViewModel>().
                Concat(ProfilesViewModels);

        private readonly IConnectionChannelProfileService _connectionChannelService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        public CellularNetworkProfilesTransmitterViewModel(IConnectionChannelProfileService connectionChannelService, IMemoryMapService memoryMapService, IDataContext context)
        {
            _connectionChannelService = connectionChannelService;
            _memoryMapService = memoryMapService;
            _context = context;

            // The groups and item models must exist before CreateObservableCollections,
            // InitializeGroups and AddActions run below, since those methods wire them together.
            ConnectionGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.Connection };
            LinkControlGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.CommunicationStability };
            // Test period selector: fixed choices come from TimeElementFactory, and a custom value
            // in seconds is limited by the numeric selector's Min and Max.
            _testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = GaltaLio.Resources.Resource.TestEventsPeriod,
                ComboBoxItems = TimeElementFactory.DualPathFrequencyOfSendingDeviceStatusReports.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = GaltaLio.Resources.Resource.TestEventsPeriod,
                    Min = 20,
                    Max = 259200,
                    Sufix = GaltaLio.Resources.Resource.UnitSecondSufix
                },
                CustomValueType = TimeValue.TimeType.SEC
            };
            _connectionPrimaryServerGroup = new HeaderListItemModel { Text = GaltaLio.Resources.Resource.PrimaryServer };
            _primaryIntervalBetweenSubsequentConnectionAttempts = NewConnectionAttemptsInterval();
            // Slider limits 1 to 100 bound the value later written as
            // TransmitterConectionAttemptsBeforeSwichingToServerBackup.
            _primaryNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = GaltaLio.Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer,
                Min = 1,
                Max = 100
            };
            _primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel { Text = GaltaLio.Resources.Resource.AlwaysTryToConnectToPrimaryServerAtFirst };
            _connectionBackupServerGroup = new HeaderListItemModel { Text = GaltaLio.Resources.Resource.BackupServer };
            _backupIntervalBetweenSubsequentConnectionAttempts = NewConnectionAttemptsInterval();
            _backupNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = GaltaLio.Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,
                Min = 1,
                Max = 100
            };
            // Backup disconnect time; TimeElement.INACTIVE is the choice used when the stored
            // value is 0, and AddActions ties it to the primary-first checkbox.
            _backupDisconnectAfter = new ComboBoxTimeItemModel
            {
                Text = GaltaLio.Resources.Resource.DisconnectAfter,
                ComboBoxItems = TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = GaltaLio.Resources.Resource.DisconnectAfter,
                    Min = 15,
                    Max = 86400,
                    Sufix = GaltaLio.Resources.Resource.UnitSecondSufix
                },
                CustomValueType = TimeValue.TimeType.SEC
            };
            _isGprsWatchdog = new CheckableListItemModel { Text = GaltaLio.Resources.Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG };
            // No custom value selector is set here, so the watchdog reaction time is limited to
            // the WatchdogElements list, in minutes.
            _gprsReactAfterInactivityTime = new ComboBoxTimeItemModel
            {
                Text = GaltaLio.Resources.Resource.AfterTime,
                ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
                CustomValueType = TimeValue.TimeType.MIN
            };
            _resetDevice = new CheckableListItemModel { Text = GaltaLio.Resources.Resource.DeviceReset };

            // Collections are created before subscribing, because every message handler below
            // reads DefaultProfileViewModels or ProfilesViewModels through _allProfiles.
            CreateObservableCollections();
            InitializeGroups();
            AddActions();
            // Tokens are kept in _subscriptionTokens so the subscriptions live as long as this
            // view model holds them.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<ConnectionProfilesChangedMessage>(ProfilesChanged));
            _subscriptionTokens.Add(_messenger.Subscribe<DualPathChangedMessage>(DualPathChanged));
        }

        /// <summary>The interval between connection attempts to the primary or the backup server.</summary>
        private static ComboBoxTimeItemModel NewConnectionAttemptsInterval() => new ComboBoxTimeItemModel
        {
            Text = GaltaLio.Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,
            ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalCellularElements.Cast<object>().ToList(),
            CustomValueSelector = new NumericListItemModel
            {
                Text = GaltaLio.Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,
                Min = 70,
                Max = 1275,
                Sufix = GaltaLio.Resources.Resource.UnitSecondSufix
            },
            CustomValueType = TimeValue.TimeType.SEC
        };

        /// <summary>
        /// Maps a child view model back to its position in its own list. IndexOf gives -1 for an
        /// unknown model, and setting -1 leaves the other list's selection unchanged.
        /// </summary>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            switch (viewModel)
            {
                case CellularNetworkDefaultProfileTransmitterViewModel defaultProfileViewModel:
                    var defaultIndex = _defaultProfileViewModels.IndexOf(defaultProfileViewModel);
                    this.SelectedIndexDefaultProfile = defaultIndex;
                    break;

                case CellularNetworkProfileTransmitterViewModel profileViewModel:
                    var profileIndex = _profilesViewModels.IndexOf(profileViewModel);
                    SelectedIndexProfile = profileIndex;
                    break;
            }
        }

        private bool _isDualPath = false;
        /// <summary>
        /// In dual-path mode the backup server group and the primary server's attempt count and
        /// primary-first option are hidden; the values stay in the controls and are still written
        /// by UpdateContext.
        /// </summary>
        protected void DualPathChanged(DualPathChangedMessage message)
        {
            _isDualPath = message.IsDualPathSelected;
            _connectionBackupServerGroup.IsVisible = !_isDualPath;
            _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = !_isDualPath;
            _primaryNumberOfConnectionAttempts.IsVisible = !_isDualPath;

            // Initialize passes UpdateContext = false, so loading a configuration does not
            // immediately write the controls back into the current context.
            if (message.UpdateContext)
                UpdateContext(_context.CurrentContext);
        }

        /// <summary>
        /// Keeps one rule between two controls: a backup disconnect time other than INACTIVE
        /// requires the primary-first checkbox to be checked. Each action corrects the other
        /// control when the rule would break.
        /// </summary>
        private void AddActions()
        {
            _primaryAlwaysTryToConnectToPrimaryServer.ChangeStateAction = () =>
            {
                // Unchecking primary-first forces the disconnect time back to INACTIVE; the
                // equality check avoids setting it again when it already is.
                if (!_primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable &&
                        !_backupDisconnectAfter.SelectedValueObservable.Equals(TimeElement.INACTIVE))
                    _backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
            };

            _backupDisconnectAfter.ChangeStateAction = () =>
            {
                // Choosing a real disconnect time re-checks primary-first. Setting
                // CheckedObservable may fire the first action, but that action does nothing while
                // the box is checked.
                if (!_backupDisconnectAfter.SelectedValueObservable.Equals(TimeElement.INACTIVE) &&
                        !_primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable)
                    _primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable = true;
            };
        }

        /// <summary>
        /// Builds the fixed tree the view and SearchAssistant walk: Connection holds the test
        /// period and two server headers, and LinkControl holds the watchdog checkbox with its two
        /// children.
        /// </summary>
        private void InitializeGroups()
        {
            _connectionPrimaryServerGroup.Items = new List<ListItemModel>
            {
                _primaryIntervalBetweenSubsequentConnectionAttempts,
                _primaryNumberOfConnectionAttempts,
                _primaryAlwaysTryToConnectToPrimaryServer
            };

            _connectionBackupServerGroup.Items = new List<ListItemModel>
            {
                _backupIntervalBetweenSubsequentConnectionAttempts,
                _backupNumberOfConnectionAttempts,
                _backupDisconnectAfter
            };

            ConnectionGroup.Items = new List<ListItemModel>
            {
                _testEventsPeriod,
                _connectionPrimaryServerGroup,
                _connectionBackupServerGroup,
            };

            _isGprsWatchdog.Items = new List<ListItemModel>
            {
                _gprsReactAfterInactivityTime,
                _resetDevice
            };

            LinkControlGroup.Items = new List<ListItemModel>
            {
                _isGprsWatchdog
            };
        }

        /// <summary>
        /// Runs for every new configuration. It disposes and drops all profile view models, loads
        /// the shared settings from the memory map, applies dual-path visibility, and then rebuilds
        /// the profile lists from the device.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            Clear();

            var config = _context.CurrentContext.Config;

            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);

            #region Server
            // Communication transmitter
            // time between tests gprs
            var testEventsPeriodValue = _memoryMapService.GetParam<TransmitterGprsTestPeriod>(config)
                .Value.TenMilisecondsToSeconds();
            // The stored period is converted by TenMilisecondsToSeconds first; UpdateContext
            // applies SecondsToTenMiliseconds when writing it back. The false argument is passed
            // through to LoadValueFrom unchanged.
            _testEventsPeriod.LoadValueFrom(testEventsPeriodValue, false);

            // Primary Server:
            // Interval betwen subsequent connection attempts czas oczekiwania na gotowość modemu do połączenia
            var intervalBetweenSubsequentConnectionAttempts = _memoryMapService.GetParam<TransmitterServerIntervalBetweenConnectionAttempts>(config)
                .Value.TenMilisecondsToSeconds();
            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(intervalBetweenSubsequentConnectionAttempts, false);

            _primaryNumberOfConnectionAttempts.Value = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(config)
                .Value;

            var transmitterGlobalOptions2 = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            _primaryAlwaysTryToConnectToPrimaryServer.Checked = transmitterGlobalOptions2.IsConnectPrimaryServerFirstGprs;

            // Backup server
            // Interval betwen subsequent connection attempts
            var backupIntervalBetweenSubsequentConnectionAttempts = _memoryMapService.GetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(config)
                .Value.TenMilisecondsToSeconds();
            // A stored backup interval of 0 is shown as the MIN_1_SEC_10 element instead of being
            // loaded as a value.
            if (backupIntervalBetweenSubsequentConnectionAttempts.Equals(0d))
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = TimeElement.MIN_1_SEC_10;
            else
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(backupIntervalBetweenSubsequentConnectionAttempts, false);

            // Number of connection attempts
            var backupNumberOfConnectionAttempts = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(config)
                .Value;
            // A stored attempt count of 0 is replaced by the parameter's Default, so the slider
            // never starts below its Min of 1 from this path.
            _backupNumberOfConnectionAttempts.Value = backupNumberOfConnectionAttempts == 0 ?
                TransmitterConectionAttemptsBeforeSwichingToServerPrimary.Default : backupNumberOfConnectionAttempts;

            // Disconnect after
            var backupDisconnectAfter = _memoryMapService.GetParam<TransmitterDisconnectBackupServerAfterTime>(config)
                .Value.TenMilisecondsToSeconds();
            // Zero means no disconnect time, shown as INACTIVE; UpdateContext writes it back
            // through SelectedValueInCustomValueType.
            if (backupDisconnectAfter.Equals(0d))
                _backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
            else
                _backupDisconnectAfter.LoadValueFrom(backupDisconnectAfter, false);

            #endregion

            // The watchdog settings are fetched for the GPRS watchdog type, and WatchdogAssistant
            // spreads them over the checkbox, the time selector and the reset item.
            var watchdog = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(config,
                WatchdogType.Gprs);

            WatchdogAssistant.SetWatchdogControls(_isGprsWatchdog, _gprsReactAfterInactivityTime,
                _resetDevice, watchdog);

            // Dual-path state is taken from the global options read at the start of this method
            // and applied through the same handler used for live changes.
            DualPathChanged(new DualPathChangedMessage(this)
            {
                IsDualPathSelected = transmitterGlobalOptions.IsDualPath,
                UpdateContext = false
            });

            // Profiles are built last, after Clear has given fresh empty collections.
            BuildAllProfiles();
        }

        /// <summary>
        /// Creates a default profile when the device list has none. The profile comes from the
        /// factory, gets new SMS and cellular channel objects, and is inserted at position 0 of the
        /// device profile list so it comes before the custom profiles.
        /// </summary>
        private void AddDefaultProfile()
        {
            var defaultProfileViewModel = Mvx.IoCProvider.IoCConstruct<CellularNetworkDefaultProfileTransmitterViewModel>();
            defaultProfileViewModel.IsShown = IsShown;
            defaultProfileViewModel.ParentView = this;
            defaultProfileViewModel.ListView = DefaultProfileViewModels;
            defaultProfileViewModel.ListViewIndex = 0;

            var newProfile = ConnectionChannelProfileFactory.GetDefaultProfile();
            newProfile.SmsChannel = new SmsModeChannel();
            newProfile.CellularNetworkChannel = new CellularNetworkChannel();

            var profileObservable = new ConnectionChannelProfileObservable(newProfile);

            defaultProfileViewModel.Initialize(profileObservable);

            DefaultProfileViewModels.Add(defaultProfileViewModel);
            _context.ObservableDevice.ConnectionChannelProfiles.Insert(0, profileObservable);
        }
        /// <summary>
        /// Disposes every child before CreateObservableCollections replaces the collections, since
        /// the old instances are no longer reachable through _allProfiles afterwards.
        /// </summary>
        private void Clear()
        {
            foreach (var viewModel in _allProfiles)
                viewModel.Dispose();

            CreateObservableCollections();
            SelectedItem = null;
        }

        /// <summary>
        /// Adds one group titled with this page's name to the search results. It holds matches from
        /// both setting groups and from every profile, and it is added even when it ends up empty;
        /// hidden pages add nothing.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (!_isShown)
                return;

            var searchedGroup = new SearchedElementsGroup
            {
                Header = Title
            };

            SearchAssistant.AddGroup(this, _connectionServerGroup, searchedGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _linkControlServerGroup, searchedGroup, message.SearchText);

            foreach (var viewModel in _allProfiles)
                viewModel.Search(this, message, searchedGroup);

            message.SearchElementsGroups.Add(searchedGroup);
        }

        /// <summary>
        /// New collections get the change handlers attached here; any other place that swaps a
        /// collection (AddProfile) has to attach them again.
        /// </summary>
        private void CreateObservableCollections()
        {
            DefaultProfileViewModels = new ObservableCollection<CellularNetworkDefaultProfileTransmitterViewModel>();
            ProfilesViewModels = new ObservableCollection<CellularNetworkProfileTransmitterViewModel>();

            DefaultProfileViewModels.CollectionChanged += DefaultProfileViewModels_CollectionChanged;
            ProfilesViewModels.CollectionChanged += ProfilesViewModels_CollectionChanged;
        }

        /// <summary>
        /// Raising ProfilesHeader here keeps the count/limit text current after each add or remove.
        /// </summary>
        private void ProfilesViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => ProfilesViewModels);
            RaisePropertyChanged(() => ProfilesHeader);
        }

        private void DefaultProfileViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => DefaultProfileViewModels);
        }

        /// <summary>
        /// Server group and option labels switch to SIM wording on dual-SIM devices. The ternaries
        /// inside each branch follow the branch's own condition, so SIM1/SIM2 are inserted only in
        /// the dual-SIM branch.
        /// </summary>
        public override void ViewAppearing()
        {
            var dualSim = _context.ObservableDevice.IsDualSim;
            if (dualSim)
            {
                _connectionPrimaryServerGroup.Text = GaltaLio.Resources.Resource.SIMServerTemplate.
                        Replace("{0}", dualSim ? GaltaLio.Resources.Resource.SIM1 : string.Empty);
                _connectionBackupServerGroup.Text = GaltaLio.Resources.Resource.SIMServerTemplate.
                     Replace("{0}", dualSim ? GaltaLio.Resources.Resource.SIM2 : string.Empty);

                _primaryNumberOfConnectionAttempts.Text = GaltaLio.Resources.Resource.
                    SIMNumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = GaltaLio.Resources.Resource.
                    SIMNumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;

                _primaryAlwaysTryToConnectToPrimaryServer.Text = GaltaLio.Resources.Resource.
                    SIMAlwaysTryToConnectToPrimaryServerAtFirst;
            }
            else
            {
                _connectionPrimaryServerGroup.Text = GaltaLio.Resources.Resource.PrimaryServerTemplate.
                        Replace("{0}", dualSim ? "(" + GaltaLio.Resources.Resource.SIM1 + ")" : string.Empty);
                _connectionBackupServerGroup.Text = GaltaLio.Resources.Resource.BackupServerTemplate.
                     Replace("{0}", dualSim ? "(" + GaltaLio.Resources.Resource.SIM2 + ")" : string.Empty);

                _primaryNumberOfConnectionAttempts.Text = GaltaLio.Resources.Resource.
                    NumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = GaltaLio.Resources.Resource.
                    NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;

                _primaryAlwaysTryToConnectToPrimaryServer.Text = GaltaLio.Resources.Resource.
                    AlwaysTryToConnectToPrimaryServerAtFirst;
            }

            RemovedItem = true;

            // When no custom profile is selected, the first default profile becomes the selection
            // and gets its own ViewAppearing call.
            if (DefaultProfileViewModels.Count > 0 && SelectedIndexProfile == -1)
            {
                SelectedIndexDefaultProfile = 0;
                SelectedItem = DefaultProfileViewModels[0];
                SelectedItem?.ViewAppearing();
            }
        }

        /// <summary>
        /// Re-syncs the children with the device profile list when another part of the app
        /// announces a change for this channel type; messages for other channels are ignored. The
        /// work runs on the main thread because it changes bound collections.
        /// </summary>
        private async void ProfilesChanged(ConnectionProfilesChangedMessage message)
        {
            if (message.ChannelToUpdate != ChannelType)
                return;

            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
            {
                // The default entry is created if missing, otherwise re-initialised from its own
                // Profile so it picks up changes made in the shared observable.
                if (!DefaultProfileViewModels.Any())
                {
                    AddDefaultProfile();
                }
                else
                {
                    var defaultProfileViewModel = DefaultProfileViewModels.First();
                    defaultProfileViewModel.IsShown = IsShown;
                    defaultProfileViewModel.Initialize(defaultProfileViewModel.Profile);
                }

                foreach (var profile in _context.ObservableDevice.ConnectionChannelProfiles)
                {
                    if (profile is ConnectionChannelProfileObservable && !profile.IsDefault)
                    {
                        var connectionChannelProfile = profile as ConnectionChannelProfileObservable;

                        // Custom profiles are matched to existing view models by Profile.Index. A
                        // match is re-initialised in place, and only unmatched indices get a new
                        // view model appended.
                        if (ProfilesViewModels.Any(e => e.Profile.Index == profile.Index))
                        {
                            var viewModel = ProfilesViewModels.First(e => e.Profile.Index == profile.Index);
                            viewModel.IsShown = IsShown;
                            viewModel.Initialize(connectionChannelProfile);
                            continue;
                        }

                        var profileViewModel = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfileTransmitterViewModel>();
                        profileViewModel.IsShown = IsShown;
                        profileViewModel.ParentView = this;
                        profileViewModel.ListView = ProfilesViewModels;
                        profileViewModel.ListViewIndex = connectionChannelProfile.Index;
                        profileViewModel.Initialize(connectionChannelProfile);
                        ProfilesViewModels.Add(profileViewModel);
                    }
                }

                // Usuwanie profilu który nie istnieje w MemoryMap
                var allCustomElements = _context.ObservableDevice.ConnectionChannelProfiles.
                    OfType<ConnectionChannelProfileObservable>().
                        Where(e => !e.IsDefault).
                            Select(e => e.Index);

                // allCustomElements is a lazy query, so each Contains check enumerates the device
                // list as it is at that moment. Matches are copied to an array before removal
                // because RemoveCommand changes ProfilesViewModels.
                var itemsToRemove = ProfilesViewModels.Where(e => !allCustomElements.Contains(e.Profile.Index)).
                    Cast<CellularNetworkProfileTransmitterViewModel>().ToArray();

                foreach (var item in itemsToRemove)
                    await RemoveCommand(item, false);
            },true);
        }

        /// <summary>
        /// Splits the device profile list in order: default profiles go to the default list and
        /// everything else to the custom list, each child getting this page as parent and its
        /// profile Index as list index.
        /// </summary>
        private void BuildAllProfiles()
        {
            foreach (var profile in _context.ObservableDevice.ConnectionChannelProfiles)
            {
                if (profile is ConnectionChannelProfileObservable)
                {
                    var profileObservable = profile as ConnectionChannelProfileObservable;

                    if (profileObservable.IsDefault)
                    {
                        var profileViewModel = Mvx.IoCProvider.IoCConstruct<CellularNetworkDefaultProfileTransmitterViewModel>();
                        profileViewModel.IsShown = IsShown;
                        profileViewModel.ParentView = this;
                        profileViewModel.ListView = DefaultProfileViewModels;
                        profileViewModel.ListViewIndex = profileObservable.Index;
                        profileViewModel.Initialize(profileObservable);
                        DefaultProfileViewModels.Add(profileViewModel);
                        continue;
                    }

                    var customProfileViewModel = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfileTransmitterViewModel>();
                    customProfileViewModel.IsShown = IsShown;
                    customProfileViewModel.ParentView = this;
                    customProfileViewModel.ListView = ProfilesViewModels;
                    customProfileViewModel.ListViewIndex = profileObservable.Index;
                    customProfileViewModel.Initialize(profileObservable);
                    ProfilesViewModels.Add(customProfileViewModel);
                }
            }

            // Guarantees at least one default entry, which ViewAppearing and RemoveCommand rely on
            // when they select default index 0.
            if (DefaultProfileViewModels.Count <= 0)
                AddDefaultProfile();
        }

        /// <summary>
        /// The base class is disposed first, then each child profile view model.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            foreach (var viewModel in _allProfiles)
                viewModel.Dispose();
        }

        /// <summary>
        /// Accepts either one view model or a list from the view. A single item gets ViewAppearing
        /// and is navigated to. Several items clear SelectedItem. An empty list clears it only when
        /// neither list has a selection. Any other non-null argument must be an IList or the cast
        /// throws.
        /// </summary>
        public override async void SetContentCommand(object profileViewModels)
        {
            if (profileViewModels == null)
                return;

            if (profileViewModels is BaseViewModel viewModel)
            {
                ((IMvxViewModel)viewModel).ViewAppearing();
                await _navigationService.Navigate(viewModel);
                return;
            }

            var viewModels = ((IList)profileViewModels).Cast<BaseViewModel>();

            if (viewModels.Any())
            {
                if (viewModels.Count() > 1)
                {
                    SelectedItem = null;
                }
                else
                {
                    ((IMvxViewModel)viewModels.ElementAt(0)).ViewAppearing();
                    await _navigationService.Navigate(viewModels.ElementAt(0));
                }
            }
            else if (SelectedIndexDefaultProfile == -1 && SelectedIndexProfile == -1)
                SelectedItem = null;
        }

        /// <summary>
        /// Writes this page into a device config. Profiles write first (only for a transmitter
        /// device that supports connection channel profiles), then every shared setting is
        /// converted back to stored units and set. Nothing is written while the page is hidden.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown)
                return;

            var config = device.Config;

            // Kanały komunikacji
            if (device is ITransmitterDevice && device.Properties.Support.ConnectionChannelProfiles)
                _allProfiles?.ToList().ForEach(viewModel => viewModel.UpdateContext(device, validates));

            // Połączenia podstawowe
            // Ramka testowa co test GPRS
            double testEventsPeriodValue = _testEventsPeriod.SelectedValueInCustomValueType.Value;
            // Cast to uint after conversion; the selector limits keep the seconds value
            // non-negative.
            _memoryMapService.SetParam<TransmitterGprsTestPeriod>(config,
                (uint)testEventsPeriodValue.SecondsToTenMiliseconds());

            // Serwer podstawowy
            // Oczekiwanie przed nawiązaniem połączenia
            double intervalBetweenSubsequentConnectionAttempts = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerIntervalBetweenConnectionAttempts>(config,
                (uint)intervalBetweenSubsequentConnectionAttempts.SecondsToTenMiliseconds());

            // Ilość prób przed przełączniem na backup
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(config,
                (uint)_primaryNumberOfConnectionAttempts.Value);

            // Global options are read, changed in one flag and written back whole, so the other
            // flags in the same parameter keep their values.
            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);

            transmitterGlobalOptions.IsConnectPrimaryServerFirstGprs = _primaryAlwaysTryToConnectToPrimaryServer.Checked;

            _memoryMapService.SetParam(config, transmitterGlobalOptions);

            // Serwer backup
            // Odstęp pomiędzy kolejnymi próbami połączenia
            double backupIntervalBetweenSubsequentConnectionAttempts = this._backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(config,
                (uint)backupIntervalBetweenSubsequentConnectionAttempts.SecondsToTenMiliseconds());

            // Ilość prób przed przełączniem na główny serwer
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(config,
                (uint)_backupNumberOfConnectionAttempts.Value);

            // Rozłączyć się po
            double backupDisconnectAfter = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterDisconnectBackupServerAfterTime>(config,
                (uint)backupDisconnectAfter.SecondsToTenMiliseconds());

            // Watchdog BRAMKI GPRS

            var watchdog = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config,
                (int)WatchdogType.Gprs);

            var watchdogStructure = WatchdogAssistant.SetWatchdogParams<TransmitterWatchdogSettingsParam,
                TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>(WatchdogType.Gprs,
                watchdog, _isGprsWatchdog, _gprsReactAfterInactivityTime, _resetDevice);

            _memoryMapService.SetParam(config, watchdogStructure);

            // Announces a profile change for the SMS channel, which reuses these profiles; this
            // page ignores it because ChannelToUpdate does not match its own type.
            _messenger.Publish(new ConnectionProfilesChangedMessage(this, ChannelType.Sms));

            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// Takes the next index from the connection channel service, builds a profile for it with a
        /// new cellular channel, and selects it. A MissingFieldException from this path is shown to
        /// the user as a snackbar alert instead of being thrown.
        /// </summary>
        public void AddProfileCommand()
        {
            try
            {
                var profileIndex = _connectionChannelService.GetFirstIndex();
                var observableProfile = new ConnectionChannelProfileObservable(ConnectionChannelProfileFactory.GetProfile(profileIndex));
                observableProfile.CellularNetworkChannel = new CellularNetworkChannel();
                AddProfile(observableProfile);

                AddedItem = true;
                // The profile index is used as the selected position. Setting the default index to
                // -1 afterwards leaves the custom selection in place.
                SelectedIndexProfile = profileIndex;
                SelectedIndexDefaultProfile = -1;
            }
            catch (MissingFieldException m)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.
                        AlertMessage(m.Message)));
            }
        }

        /// <summary>
        /// Adds the view model and the device profile, then rebuilds ProfilesViewModels sorted by
        /// Profile.Index. Example: indices 1, 3 plus a new 2 end as 1, 2, 3. The new collection
        /// needs its handler attached and a manual notification, since building it raises no
        /// CollectionChanged.
        /// </summary>
        private void AddProfile(ConnectionChannelProfileObservable profileObservable)
        {
            var profileViewModel = Mvx.IoCProvider.IoCConstruct<CellularNetworkProfileTransmitterViewModel>();
            profileViewModel.IsShown = IsShown;
            profileViewModel.ParentView = this;
            profileViewModel.ListView = ProfilesViewModels;
            profileViewModel.ListViewIndex = profileObservable.Index;
            profileViewModel.Initialize(profileObservable);

            ProfilesViewModels.Add(profileViewModel);
            _context.ObservableDevice.ConnectionChannelProfiles.Add(profileObservable);
            ProfilesViewModels = new ObservableCollection<CellularNetworkProfileTransmitterViewModel>(
                ProfilesViewModels.OrderBy(e => e.Profile.Index));

            ProfilesViewModels.CollectionChanged += ProfilesViewModels_CollectionChanged;
            ProfilesViewModels_CollectionChanged(this, null);
        }

        /// <summary>
        /// Removes several custom profiles after one confirmation. When the current context has an
        /// SMS channel, the dialog gets SMS-specific text and -1 instead of the item count. A false
        /// dialog result aborts before anything is removed.
        /// </summary>
        public async void RemoveProfilesCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<CellularNetworkProfileTransmitterViewModel>().ToArray();

            if (modelsCollection.Length == 0 || !modelsCollection.Any()) return;

            var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

            if (_context.CurrentContext.ChannelTypes.Any(c => c.Type == ChannelType.Sms))
            {
                viewModel.Title = modelsCollection.Count() > 1 ?
                    $"{GaltaLio.Resources.Resource.ProfilesUsedInTheSmsModeChannel}" :
                    $"{GaltaLio.Resources.Resource.ProfileUsedInTheSmsModeChannel}";

                // The confirmation text with the count is filled in only for more than one
                // profile; for a single profile it stays empty.
                viewModel.ConfirmationMessage = modelsCollection.Count() > 1 ?
                    $"{GaltaLio.Resources.Resource.RemoveElementsConfirmation.Replace("{0}",
                        $"{modelsCollection.Count()}")}" : string.Empty;

                var dialog = await _navigationService.Navigate(viewModel, -1);
                if (dialog == false) return;
            }
            else
            {
                var dialog = await _navigationService.Navigate(viewModel, modelsCollection.Count());
                if (dialog == false) return;
            }

            // Items are removed one by one without further dialogs; each call moves the selection,
            // so the final selection follows the last removal.
            foreach (var m in modelsCollection)
                await RemoveCommand(m, false);

            RemovedItem = true;
        }

        /// <summary>
        /// Removes one custom profile, optionally after a confirmation dialog, and returns false
        /// only when the dialog is refused. The view model is deactivated in the current context
        /// before it is disposed, and its profile leaves the device list if it is still there.
        /// </summary>
        public async Task<bool> RemoveCommand(CellularNetworkProfileTransmitterViewModel cellularNetworkProfileViewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

                var dialog = await _navigationService.Navigate(viewModel, 1);
                if (dialog == false) return false;
            }

            // The position is taken before removal so the selection can stay near the removed
            // item.
            var removeItemIndex = ProfilesViewModels.IndexOf(cellularNetworkProfileViewModel);

            ProfilesViewModels.Remove(cellularNetworkProfileViewModel);
            cellularNetworkProfileViewModel.SetInactive(_context.CurrentContext);
            cellularNetworkProfileViewModel.Dispose();

            if (_context.ObservableDevice.ConnectionChannelProfiles.Contains(cellularNetworkProfileViewModel.Profile))
                _context.ObservableDevice.ConnectionChannelProfiles.Remove(cellularNetworkProfileViewModel.Profile);

            if (ProfilesViewModels.Count > 0)
            {
                // Removing the last item moves the selection one step back. Example: with 3
                // profiles, removing index 2 leaves 2 items and selects index 1, while removing
                // index 0 selects the item that moved into index 0.
                if (ProfilesViewModels.Count == removeItemIndex) removeItemIndex--;

                SelectedIndexProfile = removeItemIndex;
            }
            else
            {
                // With no custom profiles left, the first default profile becomes the selection;
                // the explicit -1 afterwards also sets SavedIndex to -1.
                SelectedIndexDefaultProfile = 0;
                SelectedIndexProfile = -1;
            }
            return true;
        }
    }
}
