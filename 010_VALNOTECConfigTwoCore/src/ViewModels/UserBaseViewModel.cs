/*
 * Backs the screen for editing one user of the connected device: name, access code, partition
 * access and the remote controllers and smart tags assigned to that user. All of its state is read
 * from and written back to the shared ObservableDevice of the data context, and the User instance
 * is changed in place. A derived view model is expected to set User and then call Init before the
 * view appears, because both code-length handling and the partition list read User. Each time the
 * view appears, ViewAppearing rebuilds the partition items and the connected-device list from the
 * device. The add and remove commands then change device ownership and refresh that list.
 */
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using AppCore.Tools;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class UserBaseViewModel : BaseViewModel, IAddRemoveModel, ISearchViewModel, IPartitionHolderViewModel, IHasConnectedDevicesViewModel
    {
        private GroupListItemModel _generalOptionsGroup;
        private GroupListItemModel _partitionsGroup;
        /// <summary>
        /// Holds smart tags and remote controllers, not list-item models, so every element must
        /// implement IGroupedModel for the group helpers below.
        /// </summary>
        private ObservableCollection<object> _connectedDevicesViewModels;

        protected readonly TextListItemModel _name;
        protected readonly PasswordTextListItemModel _code;
        /// <summary>
        /// Index into ConnectedDevicesViewModels; -1 means nothing is selected.
        /// </summary>
        private int _selectedIndexConnectedDevice;
        private UserObservable _user;
        protected readonly IDataContext _context;
        protected readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Starts at 7 and is replaced in Init by the device's access-code length when the device
        /// supports a configurable length.
        /// </summary>
        protected int _maxCodeLength;
        protected bool _supportsCodeLength;
        private IEnumerable<IRemoteController> _connectedRemotes;
        private IEnumerable<ISmartTag> _connectedSmartTags;

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set
            {
                SetProperty(ref _generalOptionsGroup, value);
            }
        }
        public GroupListItemModel PartitionsGroup
        {
            get => _partitionsGroup;
            set
            {
                SetProperty(ref _partitionsGroup, value);
            }
        }

        public ObservableCollection<object> ConnectedDevicesViewModels
        {
            get => _connectedDevicesViewModels;
            set { SetProperty(ref _connectedDevicesViewModels, value); }
        }

        public int SelectedIndexConnectedDevice
        {
            get => _selectedIndexConnectedDevice;
            set
            {
                // SavedIndex always mirrors the last selection, including the value
                // RemoveDeviceCommand chooses after a removal.
                SavedIndex = value;
                SetProperty(ref _selectedIndexConnectedDevice, value);
            }
        }
        public override string Title
        {
            get => User.DisplayName;
            // Assignments are ignored, so the title always follows the user's display name.
            set { }
        }
        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; }
        public DeviceProperties DeviceProperties { get; protected set; }

        /// <summary>
        /// The connected-device section is shown when the device supports either remote controllers
        /// or AvaKey.
        /// </summary>
        public bool DisplayConnectedDevices => _context.CurrentContext.Properties.Support.RemoteController ||
                                               _context.CurrentContext.Properties.Support.AvaKey;

        public UserObservable User
        {
            get => _user;
            set => SetProperty(ref _user, value);
        }

        public bool IsAdmin => User.Category == UserCategoryType.Administrator;
        public virtual bool Validates => true;

        public UserBaseViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _generalOptionsGroup = new GroupListItemModel {Text = Resource.Details};
            _partitionsGroup = new GroupListItemModel {Text = Resource.Partitions};
            _name = new TextListItemModel(UserFactory.MaxUserNameLenght) {Text = Resource.Name};
            _maxCodeLength = 7;
            _memoryMapService = memoryMapService;
            _context = context;
            // The code field uses the base class messenger and validates each value through
            // IsProperUserCode; its length of 7 is overridden later from _maxCodeLength.
            _code = new PasswordTextListItemModel(7, _messenger)
            {
                Text = Resource.AccessCode, Hint = Resource.AccessCodeHint, ValueRegexAction = IsProperUserCode,
                CanPeek = true
            };
            ConnectedDevicesViewModels = new ObservableCollection<object>();
            // Forwarding CollectionChanged as a property change makes bindings on the whole
            // property refresh when items are added or removed.
            ConnectedDevicesViewModels.CollectionChanged += ConnectedDevicesViewModels_CollectionChanged;
        }

        private void ConnectedDevicesViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => ConnectedDevicesViewModels);
        }

        public override void ViewAppearing()
        {
            // Runs on every appearance, so the code is hidden again and partitions and devices are
            // rebuilt from the device's current state.
            _code.DisplayValue = false;
            _code.MaxLength = _maxCodeLength;
            RefreshPartitions();
            
            UpdateConnectedDevicesDisplay();
        }

        private void UpdateConnectedDevicesDisplay()
        {
            // The cleared collection is then replaced by a new instance, and the handler is
            // attached again to that instance.
            ConnectedDevicesViewModels.Clear();
            
            var observableDevice = _context.ObservableDevice;
            
            // Kept in fields as deferred queries, so they are re-evaluated against the device each
            // time they are enumerated.
            _connectedRemotes = observableDevice.RemoteControllers.Where(rc => Equals(rc.User, User));
            _connectedSmartTags = observableDevice.SmartTags.Where(rc => Equals(rc.User, User));

            SortedList<int, object> connectedRemotes = new SortedList<int, object>();
            SortedList<int, object> connectedSmartTags = new SortedList<int, object>();
            
            foreach (var connectedRemote in _connectedRemotes)
            {
                // Keys are the device ids, so each list comes out ordered by id; SortedList.Add
                // throws on a repeated key.
                connectedRemotes.Add((int)connectedRemote.Id, connectedRemote);
            }
            
            foreach (var connectedSmartTag in _connectedSmartTags)
            {
                connectedSmartTags.Add((int)connectedSmartTag.Id, connectedSmartTag);
            }

            // Smart tags come first, then remote controllers, each group in id order.
            var allDevices = connectedSmartTags.Values.Concat(connectedRemotes.Values);
            
            ConnectedDevicesViewModels = new ObservableCollection<object>(allDevices);
            ConnectedDevicesViewModels.CollectionChanged += ConnectedDevicesViewModels_CollectionChanged;
            UpdateConnectedDevicesGroups();
        }

        private void UpdateConnectedDevicesGroups()
        {
            // A deferred query over the collection rather than a snapshot; it yields each distinct
            // group id once, for example {1, 3} for devices in groups 1, 1 and 3.
            var uniqueGroups = ConnectedDevicesViewModels.Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId).Distinct();

            for (int i = 0; i < ConnectedDevicesViewModels.Count; i++)
            {
                var elm = ConnectedDevicesViewModels[i] as IGroupedModel;
                // Every device gets a new ModelGroup that keeps its own id and title and also
                // carries the full set of group ids in use.
                elm.Group = new ModelGroup(elm.Group.GroupId, elm.Group.GroupTitle, uniqueGroups);
            }
        }

        public async void AddDeviceCommand()
        {
            // Candidates are devices already owned by this user or still unassigned, ordered by
            // wireless device number.
            var availableRemoteControllers = _context.ObservableDevice.RemoteControllers.Where(rc =>
                    rc.User.Equals(User) || rc.User.Equals(UserFactory.GetUnassignedUser()))
                .OrderBy(rc => rc.WirelessDevice.Number).Cast<object>();

            var availableSmartTags = _context.ObservableDevice.SmartTags.Where(st =>
                    st.User.Equals(User) || st.User.Equals(UserFactory.GetUnassignedUser()))
                .OrderBy(s => s.WirelessDevice.Number).Cast<object>();

            IEnumerable<object> allAvialableDevices = availableSmartTags.Concat(availableRemoteControllers);

            if (!allAvialableDevices.Any())
            {
                _messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.NoDevicesToAdd)));
                return;
            }
            var addDeviceVm = Mvx.IoCProvider.IoCConstruct<AddDeviceToUserViewModel>();
            addDeviceVm.CallerUser = User;
            // The picker receives all candidates and returns the chosen subset; a null result
            // means the picker closed without a choice, and nothing is changed.
            var result = await _navigationService.Navigate<IEnumerable<object>, IEnumerable<object>>(addDeviceVm, allAvialableDevices);

            if (result == null)
                return;

            // Materialised first so the loop walks a fixed list. Every candidate is unassigned
            // before the chosen ones are reassigned. For example, if the user owns remotes 1 and 2
            // and the picker returns remote 2 and tag 5, remote 1 ends up unassigned.
            foreach (var device in allAvialableDevices.ToArray())
            {
                if (device is IUserAssignableWirelessDevice d)
                {
                    d.User = UserObservable.GetUnassignedUser();
                    d.WirelessDevice.KeeloqCounter.Resync = UserFactory.UnassignedUserId;
                }
            }

            foreach (var item in result)
            {
                if (item is IRemoteController remote)
                {
                    // The owner and resync value are written both to the returned item and to the
                    // device entry with the same id; First throws if no entry has that id.
                    remote.User = User;
                    remote.WirelessDevice.KeeloqCounter.Resync = User.Id;
                    var rc = _context.ObservableDevice.RemoteControllers.First(r => r.Id == remote.Id);
                    rc.User = User;
                    rc.WirelessDevice.KeeloqCounter.Resync = User.Id;
                }

                if (item is ISmartTag smartTag)
                {
                    smartTag.User = User;
                    smartTag.WirelessDevice.KeeloqCounter.Resync = User.Id;
                    var smart = _context.ObservableDevice.SmartTags.First(st => st.Id == smartTag.Id);
                    smart.User = User;
                    smart.WirelessDevice.KeeloqCounter.Resync = User.Id;
                }
            }

            // Rebuilds the list so it shows the new ownership and group data.
            UpdateConnectedDevicesDisplay();
        }

        public async void RemoveDevicesCommand(object elements)
        {
            // The selection is copied into an array, so removals below do not disturb the
            // enumeration of the passed collection.
            var modelsCollection = ((IEnumerable)elements).Cast<object>().ToArray();
            // Group ids are captured before removal so they can be compared afterwards.
            long[] previousUsedGroupIds = ConnectedDevicesViewModels.Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId).Distinct().ToArray();
            
            if (modelsCollection.Length > 0)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                // The confirmation dialog receives the number of selected items; a false result
                // leaves every device untouched and skips the group comparison.
                var dialogResult = await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Length);

                if (!dialogResult)
                    return;

                RemoveDevices(modelsCollection);
                
            }

            long[] actualUsedGroups = ConnectedDevicesViewModels.Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId).Distinct().ToArray();

            // An empty selection skips the dialog, so the two id sets are equal in that case.
            if (previousUsedGroupIds.DifferenceWith(actualUsedGroups).Any())
            {
                ConnectedDevicesGroupsChanged();
            }
        }

        public void RemoveDevices(object [] modelsCollection)
        {
            foreach (var listItemModel in modelsCollection)
            {
                RemoveDeviceCommand(listItemModel);
            }
        }
        public void RemoveDeviceCommand(object deviceViewModelObject)
        {
            // Anything that is not a user-assignable device observable is ignored.
            if (!(deviceViewModelObject is UserAssignableDeviceObservable deviceViewModel))
                return;

            // The index is read before removal so the selection can move to the neighbouring item.
            var index = ConnectedDevicesViewModels.IndexOf(deviceViewModel);
            deviceViewModel.User = UserFactory.GetUnassignedUser();
            deviceViewModel.WirelessDevice.KeeloqCounter.Resync = UserFactory.UnassignedUserId;
            ConnectedDevicesViewModels.Remove(deviceViewModel);
            RemovedItem = true;
            if (ConnectedDevicesViewModels.Count > 0)
            {
                // If the last item was removed, the selection moves back one. For example, with
                // three items and index 2 removed, the count becomes 2, which equals the index, so
                // index 1 is selected. An item that was not in the list gives -1 from IndexOf and
                // leaves the selection at -1.
                if (ConnectedDevicesViewModels.Count == index)
                    index--;

                SelectedIndexConnectedDevice = index;
            }
            else
                SelectedIndexConnectedDevice = -1;
        }

        /// <summary>
        /// Must run after User is set, because UpdateCodeLength rewrites User.Code.
        /// </summary>
        protected void Init()
        {
            _supportsCodeLength = _context.CurrentContext.Properties.Support.AccessCodeLength;
            // Uses the device's access-code length when the device supports it, and falls back to
            // 7 otherwise.
            _maxCodeLength = _supportsCodeLength ? _context.ObservableDevice.AccessCodeLength : 7;
            _code.MaxLength = _maxCodeLength;
            _code.ExtraData = this;
            UpdateCodeLength(_maxCodeLength);
        }

        /// <summary>
        /// Has no effect unless the device supports a configurable code length. The field's
        /// MaxLength itself is applied again in ViewAppearing from the updated _maxCodeLength.
        /// </summary>
        public void UpdateCodeLength(int newCodeLength)
        {
            if (_supportsCodeLength)
            {
                // The user's code is replaced with the result of GetUpdatedCode for the new
                // length, and that code is shown in the field.
                User.Code = User.GetUpdatedCode(newCodeLength);
                _code.Value = User.Code;
                    _maxCodeLength = newCodeLength;
            }
        }
        public IList<Models.ListModels.ListItemPartitionModel> PartitionsInfo
        {
            get => User.PartitionInfo;
            set => User.PartitionInfo = value;
        }

        /// <summary>
        /// Rebuilds User.PartitionInfo from the current checkbox items; every item in the group
        /// must be a CheckableListItemModel, or Cast throws.
        /// </summary>
        protected void UpdatePartitionDisplay()
        {
            User.PartitionInfo =
                PartitionHelper.CreatePartitionInfo(
                    PartitionsGroup.Items.Cast<CheckableListItemModel>().ToList());
        }

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
        }

        private bool IsProperUserCode(string code)
        {
            // Because && binds tighter than ||, the length check applies only when the device
            // supports a configurable code length. A code of non-code text, or of the wrong
            // length, fails with the generic validation message.
            if(!Functions.IsCodeText(code) || _context.CurrentContext.Properties.Support.AccessCodeLength && _context.ObservableDevice.AccessCodeLength != code.Length)
            {
                _code.ErrorMessage = Resource.TextBoxValidationError;
                return false;
            }
            // The code must be available against the code of every other user, which excludes this
            // user's own stored code; with no other users, All returns true.
            var result = _context.ObservableDevice.Users.Where(u => u.Id != User.Id).Select(u => u.Code).All(c=> Functions.IsAvialableCode(code,c));
            // The duplicate-code message is assigned before the result is returned.
            _code.ErrorMessage = Resource.CodeAlreadyUsed;
            return result;
        }

        protected virtual void RefreshPartitions()
        {
            // Entries for partitions that no longer exist on the device are zeroed in the user's
            // access map.
            foreach (var partitionItem in PartitionsGroup.Items)
            {
                if (_context.ObservableDevice.Partitions.Count(e => e.Id == partitionItem.Id) == 0)
                {
                    User.Partitions[partitionItem.Id] = 0;
                }
            }

            // Keeps only items whose partition still exists and rebuilds them as movable
            // checkboxes with the current name. An item is checked when the user's stored value is
            // above zero; when there is no entry, it is checked only for administrators. Single
            // throws if two partitions share an id.
            PartitionsGroup.Items = PartitionsGroup.Items.Cast<CheckableListItemModel>()
                .Where(e => _context.ObservableDevice.Partitions.Count(x => x.Id == e.Id) > 0)
                .Select(e => new MovableCheckableListItemModel
                {
                    Id = e.Id,
                    IsVisible = e.IsVisible,
                    Text = _context.ObservableDevice.Partitions.Single(x => x.Id == e.Id).DisplayName,
                    Checked = User.Partitions.ContainsKey(_context.ObservableDevice.Partitions.Single(x => x.Id == e.Id).Id) ? User.Partitions[_context.ObservableDevice.Partitions.Single(x => x.Id == e.Id).Id] > 0 : User.Category == UserCategoryType.Administrator,
                    ExtraData = _context.ObservableDevice.Partitions.Single(x => x.Id == e.Id)
                }).ToList<ListItemModel>();
                        
            // Adds items for device partitions not yet listed. For example, items 1, 2, 3 against
            // partitions 1, 3, 4 become 1, 3, 4.
            foreach (var partition in _context.ObservableDevice.Partitions)
            {
                if (PartitionsGroup.Items.Count(x => x.Id == partition.Id) <= 0)
                {
                    PartitionsGroup.Items.Add(new MovableCheckableListItemModel
                    {
                        IsVisible = true,
                        Text = partition.DisplayName,
                        Id = partition.Id,
                        Checked = User.Partitions.ContainsKey(partition.Id)
                            ? User.Partitions[partition.Id] > 0
                            : User.Category == UserCategoryType.Administrator,
                        ExtraData = partition
                    });

                }
            }
            // Sorts the list by partition id after the appends above.
            PartitionsGroup.Items = PartitionsGroup.Items.OrderBy(e => e.Id).ToList<ListItemModel>();

            foreach (var groupItem in PartitionsGroup.Items)
            {
                if (groupItem is CheckableListItemModel checkableListItem)
                    groupItem.ChangeStateAction = () =>
                    {
                        SetPartition(checkableListItem);
                    };
            }

            UpdatePartitionDisplay();
        }

        private void SetPartition(CheckableListItemModel partitionItem)
        {
            // A missing entry is created as 0 before arm and disarm access are applied.
            if (!User.Partitions.ContainsKey((short)partitionItem.Id))
            {
                User.Partitions[partitionItem.Id] = 0;
            }
            // Arm and disarm access are always set together from the single checkbox state.
            User.SetPartitionArmAccess((short)partitionItem.Id, partitionItem.Checked);
            User.SetPartitionDisarmAccess((short)partitionItem.Id, partitionItem.Checked);

            UpdatePartitionDisplay();
        }

        public virtual void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            // Both groups are searched with the user's display name as the label for any matches.
            SearchAssistant.AddGroup(sender,_generalOptionsGroup,searchedElementGroup, message.SearchText, User.DisplayName, this);
            SearchAssistant.AddGroup(sender, _partitionsGroup, searchedElementGroup, message.SearchText, User.DisplayName, this);
        }

        public void NavigateConnectedDeviceCommand(object element)
        {
            // Null elements are ignored.
            if(element==null)
                return;
            // Asks the left menu to switch to the zones and devices section, passing along the
            // chosen device.
            _messenger.Publish(new LeftMenuSelectMessage(this, MenuItemType.ZonesAndDevices, element));
        }
        public void NavigateConnectedPartitionCommand(object element)
        {
            if (element == null)
                return;
            // Asks the left menu to switch to the partitions section, passing along the chosen
            // partition.
            _messenger.Publish(new LeftMenuSelectMessage(this, MenuItemType.Partitions, element ));
        }

        public void ConnectedDevicesGroupsChanged()
        {
        }
    }
}
