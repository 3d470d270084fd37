/*
 * Presents the SMS-mode section of a transmitter configuration as a view model. It has two lists
 * of profile view models, default and custom, plus a group of SMS settings. When a
 * NewConfigurationMessage arrives, it reads the settings from the configuration's memory map and
 * builds one child view model for each connection channel profile on the device. UpdateContext
 * later writes the children and the settings back. The device's shared profile list is the source
 * of truth: add, remove and ConnectionProfilesChangedMessage handling keep the two lists and that
 * device list in step. Selection of a default profile and of a custom profile is kept mutually
 * exclusive.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Core.Factories;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Profile;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models.SearchModels;
using SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;
using MvvmCross;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmsModeProfilesTransmitterViewModel : ProfilesTransmitterBaseViewModel, IConnectionChannel, IAddRemoveModel, IAddRemoveModelExtended, IContextUpdater
    {
        /// <summary>
        /// Holds the view models for default profiles. AddDefaultProfile and BuildAllProfiles make
        /// sure it is never left empty after a build or a ViewAppearing.
        /// </summary>
        private ObservableCollection<SmsModeDefaultProfileTransmitterViewModel> _defaultProfileViewModels;
        public ObservableCollection<SmsModeDefaultProfileTransmitterViewModel> DefaultProfileViewModels
        {
            get => _defaultProfileViewModels;
            set => SetProperty(ref _defaultProfileViewModels, value);
        }
        /// <summary>
        /// Holds the view models for custom (non-default) profiles. AddProfile replaces the
        /// instance with a copy sorted by profile Index, so bindings must follow the property
        /// rather than the object.
        /// </summary>
        private ObservableCollection<SmsModeProfileTransmitterViewModel> _profilesViewModels;
        public ObservableCollection<SmsModeProfileTransmitterViewModel> ProfilesViewModels
        {
            get => _profilesViewModels;
            set => SetProperty(ref _profilesViewModels, value);
        }

        private SmsModeProfileTransmitterBaseViewModel _selectedItem;
        public SmsModeProfileTransmitterBaseViewModel SelectedItem
        {
            get => _selectedItem;
            set => SetProperty(ref _selectedItem, value);
        }

        private int _selectedIndexProfile;
        public int SelectedIndexProfile
        {
            get => _selectedIndexProfile;
            // Setting a value of 0 or more clears the default-list selection to -1. The other
            // setter only reacts to values of 0 or more, so the two setters never recurse into
            // each other. SavedIndex is updated on every set, including -1.
            set
            {
                SavedIndex = value;
                if (value >= 0)
                {
                    SelectedIndexDefaultProfile = -1;
                }

                SetProperty(ref _selectedIndexProfile, value);
            }
        }

        private int _selectedIndexDefaultProfile;
        public int SelectedIndexDefaultProfile
        {
            get => _selectedIndexDefaultProfile;
            // Mirror of SelectedIndexProfile: choosing a default profile deselects any custom
            // profile, so at most one of the two lists shows a selection.
            set
            {
                if (value >= 0)
                {
                    SelectedIndexProfile = -1;
                }

                SetProperty(ref _selectedIndexDefaultProfile, value);
            }
        }
        private GroupListItemModel _connectionGroup;
        public GroupListItemModel ConnectionGroup
        {
            get => _connectionGroup;
            set => SetProperty(ref _connectionGroup, value);
        }

        /// <summary>
        /// These members use `new` and so hide the base class members of the same names; code that
        /// reaches this object through a base-class reference reads the base versions, not these.
        /// </summary>
        public new bool AddedItem { get; set; }
        public new bool RemovedItem { get; set; }
        public new int SavedIndex { get; set; }
        public new bool IsMultiList { get; set; }
        public new int AddedEventSpecialIndex { get; }

        /// <summary>
        /// The settings below are created once in the constructor and reused across configurations;
        /// Initialize only reloads their values.
        /// </summary>
        private readonly SliderListItemModel _smsModeAfterFailedConnectionAttempts;
        private readonly ComboBoxTimeItemModel _testEventsPeriod;
        private readonly CheckableListItemModel _isFastEventMode;

        private readonly IConnectionChannelProfileService _connectionChannelService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        private bool _isShown;
        public new bool IsShown
        {
            get => _isShown;
            // Propagates visibility to every profile view model, defaults and custom alike. Newly
            // created children copy IsShown at creation time instead.
            set
            {
                SetProperty(ref _isShown, value);
                _allProfiles.ToList().ForEach(p => { p.IsShown = value; });
            }
        }

        public new ChannelType ChannelType => ChannelType.Sms;

        public override string Title => Resource.SmsMode;

        /// <summary>
        /// Renders as the Profiles label, two spaces, then current custom count over the device's
        /// custom-profile capacity, e.g. "Profiles  3/8" for three profiles and a capacity of 8.
        /// </summary>
        public string ProfilesHeader => string.Format("{0}  {1}/{2}", Resource.Profiles, ProfilesViewModels.Count, _context.ObservableDevice.Counts.ConnectionChannelCustomProfiles);

        /// <summary>
        /// Evaluated afresh on every access: defaults first, then custom profiles, always
        /// reflecting the current collection instances.
        /// </summary>
        private IEnumerable<SmsModeProfileTransmitterBaseViewModel> _allProfiles => DefaultProfileViewModels.Cast<SmsModeProfileTransmitterBaseViewModel>().Concat(ProfilesViewModels);

        /// <summary>
        /// Maps a child view model to its position in the matching list and selects it there; the
        /// index setters clear the other list's selection. A view model not found in its list
        /// yields IndexOf -1, which clears that selection.
        /// </summary>
        public new void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is SmsModeDefaultProfileTransmitterViewModel)
            {
                var defaultProfileViewModel = (SmsModeDefaultProfileTransmitterViewModel)viewModel;
                var indexViewModel = _defaultProfileViewModels.IndexOf(defaultProfileViewModel);
                SelectedIndexDefaultProfile = indexViewModel;
            }
            else if (viewModel is SmsModeProfileTransmitterViewModel profileViewModel)
            {
                var indexViewModel = _profilesViewModels.IndexOf(profileViewModel);
                SelectedIndexProfile = indexViewModel;
            }
        }

        /// <summary>
        /// Builds the three setting items before InitializeGroups places them into ConnectionGroup.
        /// The test period offers fixed choices plus a custom entry in minutes from 1 to 65535, and
        /// the failed-attempts slider ranges from 1 to 100. Collections must exist before the
        /// message subscriptions are added, since handlers touch them.
        /// </summary>
        public SmsModeProfilesTransmitterViewModel(IConnectionChannelProfileService connectionChannelService, IMemoryMapService memoryMapService, IDataContext context)
        {
            _connectionChannelService = connectionChannelService;
            _memoryMapService = memoryMapService;
            _context = context;
            ConnectionGroup = new GroupListItemModel { Text = Resource.Connection };
            _smsModeAfterFailedConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.SmsModeAfterFailedConnectionAttempts,
                Min = 1,
                Max = 100
            };
            _testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = Resource.TestEventsPeriod,
                ComboBoxItems = new List<object>
                {
                    TimeElement.INACTIVE,
                    TimeElement.MIN_10,
                    TimeElement.MIN_30,
                    TimeElement.HOUR_1,
                    TimeElement.HOUR_2,
                    TimeElement.HOUR_4,
                    TimeElement.HOUR_8,
                    TimeElement.HOUR_12,
                    TimeElement.HOUR_24,
                    TimeElement.DAY_7,
                    TimeElement.CUSTOM
                },
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.Period,
                    Min = 1,
                    Max = ushort.MaxValue,
                    Sufix = Resource.UnitMinuteSufix
                },
                CustomValueType = TimeValue.TimeType.MIN
            };
            _isFastEventMode = new CheckableListItemModel { Text = Resource.FastEventMode };

            CreateObservableCollections();
            InitializeGroups();
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<ConnectionProfilesChangedMessage>(ProfilesChanged));
        }

        /// <summary>
        /// Runs for every new configuration. Old children are disposed first so their subscriptions
        /// do not linger, then the settings are loaded from the memory map and the profile lists
        /// are rebuilt.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            Clear();

            var config = _context.CurrentContext.Config;

            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            _isFastEventMode.Checked = transmitterGlobalOptions.IsSendSMSImmediately;

            var testPeriod = _memoryMapService.GetParam<TransmitterSmsTestPeriod>(config);
            // The stored period is converted to minutes; zero means the test is off and maps to
            // INACTIVE rather than to a custom value.
            var minutatesTestPeriod = Converters.TenMilisecondsToMinutes(testPeriod.Value);
            if (minutatesTestPeriod == 0)
            {
                _testEventsPeriod.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _testEventsPeriod.LoadValueFrom(minutatesTestPeriod, false);
            }

            // The failed-attempts parameter is read only when the device supports it; otherwise
            // the slider keeps its previous value.
            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                var mode = _memoryMapService.GetParam<TransmitterSmsModeAfterFailedConnectionAttempts>(config);
                _smsModeAfterFailedConnectionAttempts.Value = mode.Value;
            }
            BuildAllProfiles();
        }

        /// <summary>
        /// Creates a default profile carrying both an SMS channel and a cellular network channel,
        /// and inserts it at position 0 of the device's shared profile list so it precedes custom
        /// profiles there.
        /// </summary>
        private void AddDefaultProfile()
        {
            var profileViewModel = Mvx.IoCProvider.IoCConstruct<SmsModeDefaultProfileTransmitterViewModel>();
            profileViewModel.IsShown = IsShown;
            profileViewModel.ParentView = this;
            profileViewModel.ListView = DefaultProfileViewModels;
            profileViewModel.ListViewIndex = 0;
            var profile = ConnectionChannelProfileFactory.GetDefaultProfile();
            profile.SmsChannel = new SmsModeChannel();
            profile.CellularNetworkChannel = new CellularNetworkChannel();
            var profileObservable = new ConnectionChannelProfileObservable(profile);
            profileViewModel.Initialize(profileObservable);
            DefaultProfileViewModels.Add(profileViewModel);
            _context.ObservableDevice.ConnectionChannelProfiles.Insert(0, profileObservable);
        }

        /// <summary>
        /// Disposes every child, then swaps in fresh empty collections with handlers attached, and
        /// drops the selected item.
        /// </summary>
        private void Clear()
        {
            foreach (var profileViewModel in _allProfiles)
            {
                profileViewModel.Dispose();
            }

            CreateObservableCollections();

            SelectedItem = null;
        }

        /// <summary>
        /// Contributes to a global search only while this section is shown. The settings group is
        /// searched first, then every profile adds its own matches to the same group, which is
        /// appended to the message last.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (!_isShown)
            {
                return;
            }

            var searchedElementsGroup = new SearchedElementsGroup { Header = Title };
            SearchAssistant.AddGroup(this, _connectionGroup, searchedElementsGroup, message.SearchText);
            foreach (var model in _allProfiles)
            {
                model.Search(this, message, searchedElementsGroup);
            }

            message.SearchElementsGroups.Add(searchedElementsGroup);
        }

        /// <summary>
        /// Any code that replaces these collections must re-subscribe the handlers, as AddProfile
        /// does, or the header and list bindings stop updating.
        /// </summary>
        private void CreateObservableCollections()
        {
            DefaultProfileViewModels = new ObservableCollection<SmsModeDefaultProfileTransmitterViewModel>();
            ProfilesViewModels = new ObservableCollection<SmsModeProfileTransmitterViewModel>();
            DefaultProfileViewModels.CollectionChanged += DefaultProfileViewModels_CollectionChanged;
            ProfilesViewModels.CollectionChanged += ProfilesViewModels_CollectionChanged;
        }

        private void ProfilesViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // ProfilesHeader depends on the custom profile count, so it is re-raised whenever that
            // list changes.
            RaisePropertyChanged(() => ProfilesViewModels);
            RaisePropertyChanged(() => ProfilesHeader);
        }

        private void DefaultProfileViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => DefaultProfileViewModels);
        }

        /// <summary>
        /// Guarantees a default profile exists before the view shows. If no custom profile is
        /// selected, it selects the first default and runs its ViewAppearing so its content is
        /// ready.
        /// </summary>
        public override void ViewAppearing()
        {
            if (DefaultProfileViewModels.Count == 0)
            {
                AddDefaultProfile();
            }
            RemovedItem = true;

            if (DefaultProfileViewModels.Count > 0 && SelectedIndexProfile == -1)
            {
                SelectedIndexDefaultProfile = 0;
                SelectedItem = DefaultProfileViewModels[0];
                (SelectedItem as MvxViewModel)?.ViewAppearing();
            }

            // The failed-attempts slider is visible only when the device supports the option and a
            // cellular network monitoring channel is present.
            var isActiveChannel = _context.ObservableDevice.MonitoringChannels.Any(e=> e.Type == ChannelType.CellularNetwork);

            _smsModeAfterFailedConnectionAttempts.IsVisible = _context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts && isActiveChannel;
        }

        /// <summary>
        /// Reacts only to messages for this view model's channel type, Sms. The message
        /// UpdateContext publishes targets CellularNetwork, so it does not re-enter this handler.
        /// The work is dispatched to the main thread because the collections are UI-bound.
        /// </summary>
        private async void ProfilesChanged(ConnectionProfilesChangedMessage message)
        {
            if (message.ChannelToUpdate != ChannelType)
            {
                return;
            }

            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
            {
                if (DefaultProfileViewModels.Count == 0)
                {
                    AddDefaultProfile();
                }
                else
                {
                    // An existing default view model is kept and reinitialized from its own
                    // profile rather than recreated.
                    var defaultProfile = DefaultProfileViewModels.First();
                    defaultProfile.IsShown = IsShown;
                    defaultProfile.Initialize(defaultProfile.Profile);
                }

                // Custom view models are matched to device profiles by Index. A match is
                // reinitialized in place; an unmatched device profile gets a new view model
                // appended.
                foreach (var profile in _context.ObservableDevice.ConnectionChannelProfiles)
                {
                    if (profile is ConnectionChannelProfileObservable && !profile.IsDefault)
                    {
                        var profileObservable = profile as ConnectionChannelProfileObservable;
                        if (ProfilesViewModels.Any(e => e.Profile.Index == profile.Index))
                        {
                            var viewModel = ProfilesViewModels.First(e => e.Profile.Index == profile.Index);
                            viewModel.IsShown = IsShown;
                            viewModel.Initialize(profileObservable);
                        }
                        else
                        {
                            var profileViewModel = Mvx.IoCProvider.IoCConstruct<SmsModeProfileTransmitterViewModel>();
                            profileViewModel.IsShown = IsShown;
                            profileViewModel.ParentView = this;
                            profileViewModel.ListView = ProfilesViewModels;
                            profileViewModel.ListViewIndex = profileObservable.Index;
                            profileViewModel.Initialize(profileObservable);
                            ProfilesViewModels.Add(profileViewModel);
                        }
                    }
                }

                // Removes view models whose Index no longer appears among the device's custom
                // profiles. The list is materialized with ToArray first because RemoveCommand
                // modifies ProfilesViewModels while the loop runs. No confirmation dialog is
                // shown.
                var allCustomElements = _context.ObservableDevice.ConnectionChannelProfiles.OfType<ConnectionChannelProfileObservable>().Where(e => !e.IsDefault).Select(e => e.Index);
                var elementsToRemove = ProfilesViewModels.Cast<SmsModeProfileTransmitterViewModel>().Where(e => !allCustomElements.Contains(e.Profile.Index)).ToArray();
                foreach (var element in elementsToRemove)
                {
                    await RemoveCommand(element, false);
                }
            }, true);

        }

        /// <summary>
        /// Splits the device's profiles by IsDefault into the two lists, keeping device order.
        /// Entries that are not ConnectionChannelProfileObservable are skipped. If the device had
        /// no default profile, one is created and also inserted into the device list.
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
                        var profileViewModel = Mvx.IoCProvider.IoCConstruct<SmsModeDefaultProfileTransmitterViewModel>();
                        profileViewModel.IsShown = IsShown;
                        profileViewModel.ParentView = this;
                        profileViewModel.ListView = DefaultProfileViewModels;
                        profileViewModel.ListViewIndex = profileObservable.Index;
                        profileViewModel.Initialize(profileObservable);
                        DefaultProfileViewModels.Add(profileViewModel);
                    }
                    else
                    {
                        var profileViewModel = Mvx.IoCProvider.IoCConstruct<SmsModeProfileTransmitterViewModel>();
                        profileViewModel.IsShown = IsShown;
                        profileViewModel.ParentView = this;
                        profileViewModel.ListView = ProfilesViewModels;
                        profileViewModel.ListViewIndex = profileObservable.Index;
                        profileViewModel.Initialize(profileObservable);
                        ProfilesViewModels.Add(profileViewModel);
                    }
                }
            }
            if (DefaultProfileViewModels.Count == 0)
            {
                AddDefaultProfile();
            }
        }

        /// <summary>
        /// Children are disposed together with this view model, after the base disposal.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            foreach (var profileViewModel in _allProfiles)
            {
                profileViewModel.Dispose();
            }
        }

        /// <summary>
        /// A single view model is navigated to directly. For a list, more than one selected item
        /// clears SelectedItem and exactly one navigates to it. An empty list clears SelectedItem
        /// only when no default profile is selected, so a selected default keeps its content.
        /// </summary>
        public override async void SetContentCommand(object profileViewModels)
        {
            if (profileViewModels == null)
            {
                return;
            }

            if (profileViewModels is BaseViewModel)
            {
                var viewModel = (BaseViewModel)profileViewModels;
                (viewModel as MvxViewModel)?.ViewAppearing();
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
                    (viewModels.ElementAt(0) as MvxViewModel)?.ViewAppearing();
                    await _navigationService.Navigate(viewModels.ElementAt(0));
                }
            }
            else
            {
                if (SelectedIndexDefaultProfile == -1)
                {
                    SelectedItem = null;
                }
            }
        }

        /// <summary>
        /// Each child writes its own profile into the device first. The shared settings are then
        /// written into the device's configuration: fast event mode into the global options, and
        /// the test period converted from minutes with MinutesToTenMiliseconds.
        /// </summary>
        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            var viewModels = _allProfiles;

            viewModels?.ToList().ForEach(viewModel => { viewModel.UpdateContext(device, validates); });

            var config = device.Config;

            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            transmitterGlobalOptions.IsSendSMSImmediately = _isFastEventMode.Checked;
            _memoryMapService.SetParam(config, transmitterGlobalOptions);


            var timeInSeconds = Converters.MinutesToTenMiliseconds(_testEventsPeriod.SelectedValueInCustomValueType.Value);
            _memoryMapService.SetParam<TransmitterSmsTestPeriod>(config, timeInSeconds);

            // Written only when supported, matching the guard used in Initialize.
            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                _memoryMapService.SetParam<TransmitterSmsModeAfterFailedConnectionAttempts>(config, _smsModeAfterFailedConnectionAttempts.Value);
            }

            // Tells the cellular network channel to refresh, since profiles are shared with it.
            _messenger.Publish(new ConnectionProfilesChangedMessage(this, ChannelType.CellularNetwork));
            _logger.Info($"{this} updated context");
        }

        private void InitializeGroups()
        {

            // Fixed order: test period, then fast event mode; the failed-attempts slider is
            // appended last only when the device supports it.
            ConnectionGroup.Items = new List<ListItemModel>
            {
                _testEventsPeriod, _isFastEventMode,
            };

            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                ConnectionGroup.Items.Add(_smsModeAfterFailedConnectionAttempts);
            }
        }

        /// <summary>
        /// Takes the next index from the service, builds an SMS profile for it and registers it.
        /// The new profile's Index, not its position in the sorted list, is passed as the selected
        /// index. A MissingFieldException from these calls is shown as an alert snack bar; other
        /// exceptions propagate.
        /// </summary>
        public void AddProfileCommand()
        {
            try
            {
                var index = _connectionChannelService.GetFirstIndex();
                var profile = ConnectionChannelProfileFactory.GetProfile(index);
                var profileObservable = new ConnectionChannelProfileObservable(profile);
                profileObservable.SmsChannel = new SmsModeChannel();

                AddProfile(profileObservable);

                AddedItem = true;
                SelectedIndexProfile = index;
                SelectedIndexDefaultProfile = -1;
            }
            catch (MissingFieldException ex)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(ex.Message)));
            }
        }

        /// <summary>
        /// Adds the view model and the profile to the device list, then replaces ProfilesViewModels
        /// with a copy ordered by profile Index. Because the instance changes, the handler is
        /// re-attached and invoked by hand with null arguments to refresh ProfilesViewModels and
        /// ProfilesHeader.
        /// </summary>
        private void AddProfile(ConnectionChannelProfileObservable profileObservable)
        {
            var profileViewModel = Mvx.IoCProvider.IoCConstruct<SmsModeProfileTransmitterViewModel>();
            profileViewModel.IsShown = IsShown;
            profileViewModel.ParentView = this;
            profileViewModel.ListView = ProfilesViewModels;
            profileViewModel.ListViewIndex = profileObservable.Index;
            profileViewModel.Initialize(profileObservable);
            ProfilesViewModels.Add(profileViewModel);
            _context.ObservableDevice.ConnectionChannelProfiles.Add(profileObservable);
            ProfilesViewModels = new ObservableCollection<SmsModeProfileTransmitterViewModel>(ProfilesViewModels.OrderBy(e => e.Profile.Index));
            ProfilesViewModels.CollectionChanged += ProfilesViewModels_CollectionChanged;
            ProfilesViewModels_CollectionChanged(this, null);
        }

        /// <summary>
        /// Bulk removal with a single confirmation. When a cellular network channel is active, the
        /// dialog warns that the profiles are used there and gets -1. Otherwise it gets the item
        /// count. A false answer aborts before anything is removed.
        /// </summary>
        public async void RemoveProfilesCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<SmsModeProfileTransmitterViewModel>().ToArray();

            if (!modelsCollection.Any())
            {
                return;
            }

            var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

            var cellularNetworkChannelIsActive = _context.CurrentContext.ChannelTypes.Any(c => c.Type == ChannelType.CellularNetwork);

            if (cellularNetworkChannelIsActive)
            {
                removeDialog.Title = modelsCollection.Count() > 1 ? Resource.ProfilesUsedInTheCellularNetworkChannel : Resource.ProfileUsedInTheCellularNetworkChannel;
                // For several items the placeholder is filled with the count, e.g. three profiles
                // give the confirmation text with "3"; a single item gets no confirmation text.
                removeDialog.ConfirmationMessage = modelsCollection.Count() > 1 ? Resource.RemoveElementsConfirmation.Replace("{0}", $"{modelsCollection.Count()}") : string.Empty;

                if (await _navigationService.Navigate<int, bool>(removeDialog, -1) == false)
                {
                    return;
                }
            }
            else
            {
                if (await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Count()) == false)
                {
                    return;
                }
            }

            // Each profile is removed without its own dialog, because the user already confirmed
            // once above.
            foreach (var element in modelsCollection)
            {
                await RemoveCommand(element, false);
            }

            RemovedItem = true;
        }

        /// <summary>
        /// Returns false only when the user rejects the dialog; otherwise removes the view model,
        /// marks its profile inactive in the current context, disposes it and removes its profile
        /// from the device list if present, then returns true.
        /// </summary>
        public async Task<bool> RemoveCommand(SmsModeProfileTransmitterViewModel smsModeProfileViewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                if (await _navigationService.Navigate<int, bool>(removeDialog, 1) == false)
                {
                    return false;
                }
            }

            // The position is captured before removal so the selection can move to the neighbour
            // that slides into that slot.
            var elementIndex = ProfilesViewModels.IndexOf(smsModeProfileViewModel);

            ProfilesViewModels.Remove(smsModeProfileViewModel);
            smsModeProfileViewModel.SetInactive(_context.CurrentContext);
            smsModeProfileViewModel.Dispose();
            if (_context.ObservableDevice.ConnectionChannelProfiles.Contains(smsModeProfileViewModel.Profile))
            {
                _context.ObservableDevice.ConnectionChannelProfiles.Remove(smsModeProfileViewModel.Profile);
            }

            if (ProfilesViewModels.Count > 0)
            {
                // If the last item was removed, step back one. For example, with three items,
                // removing position 2 leaves two, so position 1 is selected. Removing position 0
                // selects the former second item, now at 0.
                if (ProfilesViewModels.Count == elementIndex)
                {
                    elementIndex--;
                }
                SelectedIndexProfile = elementIndex;
            }
            else
            {
                // With no custom profiles left, selection falls back to the first default profile;
                // SelectedIndexProfile is set to -1 explicitly, which also resets SavedIndex.
                SelectedIndexDefaultProfile = 0;
                SelectedIndexProfile = -1;
            }

            return true;
        }
    }
}
