/*
 * Holds the administrator and the regular users of the current configuration as child view models,
 * kept in two collections with selection indexes that exclude each other. A
 * NewConfigurationMessage rebuilds both from the context's ObservableDevice users, creating a
 * default administrator when none is active. Add and remove commands keep the collections, the
 * context's user list and the selection in step. Messages from child view models drive removal,
 * search and access-code-length changes. UpdateContext writes the edited users back into a CPX
 * device slot by slot before announcing the change, and BeforeNavigate gates entry behind an admin
 * code check.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Users;
using GaltaLio.Factories;
using GaltaLio.Services;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Dynamic;
using System.Linq;
using System.Threading.Tasks;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class UsersViewModel : BaseViewModel, IAddRemoveModel, IContextUpdater, IPartitionSynchronizer
    {
        /// <summary>
        /// Is installer mode
        /// </summary>
        private bool _isInstallerMode;

        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set => SetProperty(ref _isInstallerMode, value);
        }

        /// <summary>
        /// The selected user
        /// </summary>
        private BaseViewModel _selectedUser;

        public BaseViewModel SelectedUser
        {
            get => _selectedUser;
            set => SetProperty(ref _selectedUser, value);
        }

        /// <summary>
        /// The selected index
        /// </summary>
        private int _selectedIndexUser;

        public int SelectedIndexUser
        {
            get => _selectedIndexUser;
            set
            {
                // SavedIndex records every assignment, including -1.
                SavedIndex = value;
                if (value >= 0)
                {
                    // Selecting a user clears the admin selection. The two setters call each other
                    // only with -1, which skips this branch, so they cannot loop.
                    SelectedIndexAdmin = -1;
                }

                SetProperty(ref _selectedIndexUser, value);
            }
        }

        private int _selectedIndexAdmin;

        public int SelectedIndexAdmin
        {
            get => _selectedIndexAdmin;
            set
            {
                if (value >= 0)
                {
                    SelectedIndexUser = -1;
                }

                SetProperty(ref _selectedIndexAdmin, value);
            }
        }

        private ObservableCollection<AdminViewModel> _adminViewModels;

        public ObservableCollection<AdminViewModel> AdminViewModels
        {
            get => _adminViewModels;
            set => SetProperty(ref _adminViewModels, value);
        }

        private ObservableCollection<UserViewModel> _userViewModels;

        public ObservableCollection<UserViewModel> UserViewModels
        {
            get => _userViewModels;
            set => SetProperty(ref _userViewModels, value);
        }

        /// <summary>
        /// Administrators come first, then users; the sequence is rebuilt on each enumeration.
        /// </summary>
        private IEnumerable<UserBaseViewModel> _allUsers => AdminViewModels.Cast<UserBaseViewModel>().Concat(UserViewModels);

        public bool AddedItem { get; set; }

        public bool RemovedItem { get; set; }

        public int SavedIndex { get; set; }

        private readonly IDataContext _context;

        private readonly IUserService _userService;

        private readonly IMemoryMapService _memoryMapService;

        private readonly IAppConfigurationService _appConfigurationService;

        public string UsersHeaderText
        {
            get
            {
                // Capacity excludes administrators, e.g. Counts.Users 16 with one admin and three
                // users gives "Users  3/15".
                return $"{Resource.Users}  {UserViewModels.Count}/{_context.ObservableDevice.Counts.Users - AdminViewModels.Count}";
            }
        }

        public bool IsMultiList { get; set; } = true;

        public UsersViewModel(IUserService userService, IMemoryMapService memoryMapService, IDataContext context, IAppConfigurationService appConfigurationService)
        {
            _context = context;
            _userService = userService;
            _memoryMapService = memoryMapService;
            _appConfigurationService = appConfigurationService;
            // Both lists start with nothing selected.
            _selectedIndexAdmin = -1;
            _selectedIndexUser = -1;
            Title = Resource.Users;
            // The admin collection is created once, while the user collection is replaced by
            // CreateObservableCollections on every Clear.
            AdminViewModels = new ObservableCollection<AdminViewModel>();
            CreateObservableCollections();
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<BrabeTia.MvvmApp.Messages.SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<RemoveUserMessage>(RemoveUser, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<AccessCodeLengthChangedMessage>(AccessCodeLengthChanged, MvxReference.Strong));
        }

        private async void AccessCodeLengthChanged(AccessCodeLengthChangedMessage message)
        {
            // This also stops the revert message published below, which carries equal lengths,
            // from running the logic again.
            if (message.OldLength == message.NewLength)
            {
                return;
            }

            var users = AdminViewModels.OfType<UserBaseViewModel>().Concat(UserViewModels);
            var shouldUpdateCodes = false;
            if (message.NewLength < message.OldLength)
            {
                // Each shortened code is compared with every other shortened code through
                // Functions.IsAvialableCode; one clash aborts the whole change.
                var codes = users.Select(vm => vm.User.GetUpdatedCode(message.NewLength)).ToList();
                for (var i = 0; i < codes.Count; i++)
                {
                    var code = codes[i];
                    var codeContainsInAnotherUserCode = codes.Where((s, si) => si != i).Any(c => !Functions.IsAvialableCode(code, c));
                    shouldUpdateCodes = !codeContainsInAnotherUserCode;
                    if (codeContainsInAnotherUserCode)
                    {
                        // Rollback restores the old length on the device and in the memory map
                        // (when supported), then shows an error dialog. It then republishes the
                        // old length as both values so listeners resync without codes changing.
                        _context.ObservableDevice.AccessCodeLength = message.OldLength;
                        if (_context.CurrentContext.Properties.Support.AccessCodeLength)
                        {
                            _memoryMapService.SetParam<CpxUserCodeLength>(_context.CurrentContext.Config, (byte)_context.ObservableDevice.AccessCodeLength);
                        }
                        var infoDialog = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
                        infoDialog.Title = Resource.Error;
                        infoDialog.InfoMessage = Resource.UserAccessCodeCannotBeShortened;
                        infoDialog.IsError = true;
                        await _navigationService.Navigate(infoDialog);
                        _messenger.Publish(new AccessCodeLengthChangedMessage(this)
                        {
                            NewLength = message.OldLength,
                            OldLength = message.OldLength
                        });
                        return;
                    }
                }
                shouldUpdateCodes = true;
            }
            else if (message.NewLength > message.OldLength)
            {
                // Lengthening is applied without any clash check.
                shouldUpdateCodes = true;
            }

            if (shouldUpdateCodes)
            {
                // The lazy users sequence is enumerated here, so it reflects the collections at
                // this point.
                foreach (var vm in users)
                {
                    vm.UpdateCodeLength(message.NewLength);
                }
            }
        }

        private async void RemoveUser(RemoveUserMessage message)
        {
            // Only regular users are searched, so the administrator cannot be removed this way.
            // When nothing matches, null is passed on.
            var viewModel = UserViewModels.SingleOrDefault(e => e.User.Equals(message.User));
            if (await RemoveCommand(viewModel))
            {
                // The child's callback runs only when the confirmation dialog was accepted.
                message.RemovedAction.Invoke();
            }
        }

        /// <summary>
        /// Changes the selected item.
        /// </summary>
        /// <param name="viewModel">The view model.</param>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            switch (viewModel)
            {
                case AdminViewModel adminViewModel:
                    // IndexOf gives -1 for an item not in the list, which clears that list's
                    // selection without touching the other.
                    var index = _adminViewModels.IndexOf(adminViewModel);
                    SelectedIndexAdmin = index;
                    break;
                case UserViewModel userViewModel:
                    var roomIndex = _userViewModels.IndexOf(userViewModel);
                    SelectedIndexUser = roomIndex;
                    break;
            }
        }

        /// <summary>
        /// Search the specified message.
        /// </summary>
        /// <param name="message">The message.</param>
        private void Search(BrabeTia.MvvmApp.Messages.SearchMessage message)
        {
            // Results are added only when the app configuration returns a saved admin code.
            if (_appConfigurationService.GetAdminCode() != null)
            {
                var group = new SearchedElementsGroup
                {
                    Header = Title
                };
                foreach (var vm in _allUsers)
                {
                    vm.Search(this, message, group);
                }

                message.SearchElementsGroups.Add(group);
            }
        }

        /// <summary>
        /// Creates the observable collections.
        /// </summary>
        private void CreateObservableCollections()
        {
            UserViewModels = new ObservableCollection<UserViewModel>();
            // A replaced collection needs the handler again so the header count keeps refreshing.
            UserViewModels.CollectionChanged += UserViewModels_CollectionChanged;
        }

        /// <summary>
        /// Handles changes of the user collection.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="NotifyCollectionChangedEventArgs" /> instance containing the event data.</param>
        private void UserViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Both the list and the count in UsersHeaderText depend on the collection.
            RaisePropertyChanged(() => UserViewModels);
            RaisePropertyChanged((() => UsersHeaderText));
        }

        /// <summary>Views the appearing.</summary>
        public override void ViewAppearing()
        {
            RemovedItem = true;
            // When no user row is selected, the view opens on the first administrator.
            if (AdminViewModels.Count > 0 && SelectedIndexUser == -1)
            {
                SelectedIndexAdmin = 0;
                SelectedUser = AdminViewModels[0];
                SelectedUser?.ViewAppearing();
            }

            foreach (var vm in _allUsers)
            {
                vm.ViewAppearing();
            }
        }

        /// <summary>
        /// Befores the navigate.
        /// </summary>
        /// <returns></returns>
        public override async Task<bool> BeforeNavigate()
        {
            // If there is no administrator, null goes to CheckCode, where the saved-code match
            // fails and the dialog is shown.
            IUser adminUser = _context.ObservableDevice.Users.FirstOrDefault(user => user.Category == UserCategoryType.Administrator);
            return await CheckCode(adminUser);
        }

        /// <summary>
        /// Add user command
        /// </summary>
        public void AddUserCommand()
        {
            try
            {
                var index = _userService.GetFirstIndex();
                // Existing codes and the current code length go to the factory with the new index.
                var user = UserFactory.GetUser(index, _context.ObservableDevice.Users.Select(u => u.Code), _context.ObservableDevice.AccessCodeLength);
                var partitions = _context.ObservableDevice.Partitions;
                var newUserObservable = new UserObservable(user, partitions.Count, _context.ObservableDevice.Support.A1D8UserIds);
                // The new user gets arm and disarm access exactly on the partitions flagged
                // IsDefault.
                for (var pi = 0; pi < partitions.Count; pi++)
                {
                    var partitionId = partitions[pi].Id;
                    newUserObservable.SetPartitionArmAccess(partitionId, partitions[pi].IsDefault);
                    newUserObservable.SetPartitionDisarmAccess(partitionId, partitions[pi].IsDefault);
                }
                // With updateContext, the user is also added to the device's list and the
                // collection is re-sorted by Id.
                AddUser(newUserObservable, true);
                AddedItem = true;
                // The selection follows the new index shifted by one, e.g. index 3 sets
                // SelectedIndexUser to 2.
                SelectedIndexUser = index - 1;
                SelectedIndexAdmin = -1;
            }
            catch (MissingFieldException ex)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(ex.Message)));
            }
        }

        /// <summary>Dispose.</summary>
        /// <param name="disposing">If set to <see langword="true" /> disposing.</param>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            // Child view models are disposed after the base, administrators first.
            foreach (var vm in _allUsers)
            {
                vm.Dispose();
            }
        }

        /// <summary>
        /// Set content command
        /// </summary>
        /// <param name="userViewModels"></param>
        public async void SetContentCommand(object userViewModels)
        {
            if (userViewModels == null)
            {
                return;
            }

            // The argument is either one view model or an IList of selected items from a
            // multi-select list.
            if (userViewModels is BaseViewModel viewModel)
            {
                viewModel.ViewAppearing();
                await _navigationService.Navigate(viewModel);
            }
            else
            {
                var vms = ((IList)userViewModels).Cast<BaseViewModel>();
                if (vms.Any())
                {
                    // Several selected rows clear the detail view, a single row is shown and
                    // navigated to, and an empty selection clears it only when neither list has an
                    // index.
                    if (vms.Count() > 1)
                    {
                        SelectedUser = null;
                    }
                    else
                    {
                        vms.ElementAt(0).ViewAppearing();
                        await _navigationService.Navigate(vms.ElementAt(0));
                    }
                }
                else if (SelectedIndexAdmin == -1 && SelectedIndexUser == -1)
                {
                    SelectedUser = null;
                }
            }
        }

        public async Task<bool> RemoveCommand(UserViewModel userViewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                // The dialog receives the item count and returns whether removal was confirmed.
                if (!await _navigationService.Navigate<int, bool>(viewModel, 1))
                {
                    return false;
                }
            }

            // The index is taken before removal so the selection can move to the row that takes
            // its place. For example, with three users and index 2 removed, the count becomes 2,
            // equal to the index, so the selection moves up to 1.
            var index = UserViewModels.IndexOf(userViewModel);
            UserViewModels.Remove(userViewModel);
            userViewModel.Dispose();
            // The user leaves the device's list as well, so UpdateContext later fills that slot as
            // unassigned.
            _context.ObservableDevice.Users.Remove(userViewModel.User);
            if (UserViewModels.Count > 0)
            {
                if (UserViewModels.Count == index)
                {
                    index--;
                }

                SelectedIndexUser = index;
            }
            else
            {
                // With no users left, the selection moves to the administrator row.
                SelectedIndexAdmin = 0;
                SelectedIndexUser = -1;
            }

            return true;
        }

        /// <summary>
        /// Remove elements command
        /// </summary>
        /// <param name="elements"></param>
        public async void RemoveUsersCommand(object elements)
        {
            // One dialog confirms the whole batch with its count, then each user is removed
            // without asking again.
            var modelsCollection = ((IEnumerable)elements).Cast<UserViewModel>().ToArray();
            if (modelsCollection.Length != 0)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                if (!await _navigationService.Navigate<int, bool>(viewModel, modelsCollection.Length))
                {
                    return;
                }

                foreach (var userVM in modelsCollection)
                {
                    await RemoveCommand(userVM, showRemoveDialog: false);
                }

                RemovedItem = true;
            }
        }

        private void Initialize(NewConfigurationMessage message)
        {
            // Clear disposes the user view models and starts a new collection; the admin list is
            // replaced inside AddAdministrator.
            Clear();

            IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;
            foreach (var user in _context.ObservableDevice.Users)
            {
                // Inactive users get no view model.
                if (!user.IsActive)
                {
                    continue;
                }

                if (user.Category == UserCategoryType.Administrator)
                {
                    AddAdministrator(user);
                }
                else
                {
                    AddUser(user);
                }
            }

            // A configuration without an active administrator still gets one from the factory,
            // sized to the partition count.
            if (AdminViewModels.Count == 0)
            {
                var adminCodeLength = _memoryMapService.GetParam<CpxUserCodeLength>(_context.CurrentContext.Config).Value;
                var newAdmin = UserFactory.GetAdministrator(_context.CurrentContext.Counts.Partitions);
                AddAdministrator(newAdmin);
            }
        }

        private void Clear()
        {
            foreach (var viewModel in UserViewModels)
            {
                viewModel.Dispose();
            }

            CreateObservableCollections();
            SelectedUser = null;
        }

        private void AddAdministrator(IUser user)
        {
            var observable = GetAdminObservable(user);
            observable.DisplayCategory = _context.CurrentContext.Properties.Support.UserCategory;
            // Only one administrator is kept; each call replaces the previous one.
            AdminViewModels.Clear();
            var viewModel = Mvx.IoCProvider.IoCConstruct<AdminViewModel>();
            viewModel.Initialize(observable);
            AdminViewModels.Add(viewModel);
        }

        private void AddUser(IUser user, bool updateContext = false)
        {
            var observable = GetUserObservable(user);
            observable.DisplayCategory = _context.CurrentContext.Properties.Support.UserCategory;
            var viewModel = Mvx.IoCProvider.IoCConstruct<UserViewModel>();
            viewModel.Initialize(observable);
            UserViewModels.Add(viewModel);
            if (updateContext)
            {
                _context.ObservableDevice.Users.Add(user);
                // Replacing the collection raises no CollectionChanged, so the handler is attached
                // again and called once by hand to refresh the bindings and header.
                UserViewModels = new ObservableCollection<UserViewModel>(UserViewModels.OrderBy(e => e.User.Id));
                UserViewModels.CollectionChanged += UserViewModels_CollectionChanged;
                UserViewModels_CollectionChanged(this, null);
            }
        }

        private UserObservable GetAdminObservable(IUser user)
        {
            // A plain IUser is wrapped in a new AdminObservable, while an existing observable is
            // reused as is.
            if (!(user is UserObservable observable))
            {
                return new AdminObservable(user, _context.ObservableDevice.Partitions.Count, _context.ObservableDevice.Support.A1D8UserIds);
            }

            return observable;
        }
        private UserObservable GetUserObservable(IUser user)
        {
            if (!(user is UserObservable observable))
            {
                return new UserObservable(user, _context.ObservableDevice.Partitions.Count, _context.ObservableDevice.Support.A1D8UserIds);
            }

            return observable;
        }

        /// <summary>
        /// Checks the code.
        /// </summary>
        /// <returns><c>true</c>, if code was checked, <c>false</c> otherwise.</returns>
        private async Task<bool> CheckCode(IUser adminUser)
        {

            var savedAdminCode = _appConfigurationService.GetAdminCode();
            // A missing saved code, or one that differs from the administrator's code, leads to
            // the access dialog.
            if (savedAdminCode != null && savedAdminCode == adminUser?.Code)
            {
                return true;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<AccessToModifyUsersDialogViewModel>();
            viewModel.Title = Resource.AccessToModifyUsers;
            // The dialog's result decides whether navigation goes ahead.
            return await _navigationService.Navigate<IUser, bool>(viewModel, adminUser);
        }

        /// <summary>
        /// Updates the context.
        /// </summary>
        /// <param name="device"></param>
        /// <param name="validates"></param>
        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // Devices that are not CPX are ignored and no message is published.
            if (!(device is ICpxDevice cpxDevice))
            {
                return;
            }

            // The device's list is rebuilt with one entry per slot id from 0 to Counts.Users - 1,
            // so position equals id. For example, four slots with users at ids 0 and 2 give user
            // 0, unassigned, user 2, unassigned.
            cpxDevice.Users?.Clear();
            for (var id = 0; id < device.Counts.Users; id++)
            {
                UserBaseViewModel userViewModel = _allUsers.FirstOrDefault(u => u.User.Id == id);
                if (userViewModel != null)
                {
                    // With validation on, a user whose code is invalid is left out of the list and
                    // an unassigned user takes its slot, so later entries keep their slots.
                    if (!validates || userViewModel.Validates)
                    {
                        var user = UserFactory.GetUser(cpxDevice, userViewModel.User);
                        cpxDevice.Users.Add(user);
                    }
                    else
                    {
                        cpxDevice.Users.Add(UserFactory.GetUnassignedUser(cpxDevice) as User);
                    }
                }
                else
                {
                    cpxDevice.Users.Add(UserFactory.GetUnassignedUser(cpxDevice) as User);
                }
            }

            // The validates flag travels with the message so receivers know which mode was used.
            _messenger.Publish(new DevicesChangedMessage(this, device, validates));
            _logger.Info(String.Format("{0} updated context", this));
        }

        /// <summary>
        /// Refreshes the partitions.
        /// </summary>
        /// <param name="device"></param>
        /// <param name="validates"></param>
        public void RefreshPartitions(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // A partition refresh is handled by rewriting every user through UpdateContext.
            UpdateContext(device, validates);
        }
    }
}
