/*
 * Edits one smart tag marker through a single user picker in a details group, and writes the tag
 * into a CPX device. Initialize stores the tag and reuses ViewAppearing to fill the user list,
 * with an unassigned placeholder first. Changing the picker sets the tag's user and its keeloq
 * resync value together. UpdateContext rebuilds the tag's SnapL sections and appends a domain
 * smart tag built from the observable to the device, without touching memory map parameters.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.ViewModels;
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Extensions;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartTagPastilleViewModel : BaseViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<SmartTagObservable>, ISearchViewModel,
        IContextUpdater
    {
        private GroupListItemModel _generalOptionsGroup;
        private SmartTagObservable _smartTag;
        private readonly ComboBoxListItemModel _user;
        private ComboBoxListItemModel[] _buttons;
        private readonly IDataContext _context;
        private readonly IUser _unassignedUserObservable;

        public SmartTagPastilleViewModel(IDataContext context)
        {
            _context = context;
            _generalOptionsGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.Details };
            _user = new ComboBoxListItemModel { Text = GaltaLio.Resources.Resource.User };
            // Placeholder listed first and selected when the tag's user is not among the device
            // users; it is created with id 0.
            _unassignedUserObservable = new UserObservable(UserFactory.GetUnassignedUser(), 0, context.ObservableDevice.Support.A1D8UserIds);
            Group = new ModelGroup { GroupId = (long)GroupType.SmartTag, GroupTitle = Functions.EnumDescriptionToString(GroupType.SmartTag) };
            // Groups can be built here because their only item, the user picker, already exists.
            InitializeGroups();
            AddActions();
        }

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public SmartTagObservable SmartTag
        {
            get => _smartTag;
            set => SetProperty(ref _smartTag, value);
        }

        public override string Title => ((UserObservable)SmartTag.User)?.DisplayName;

        public uint OrderKey => SmartTag.Id;

        public ModelGroup Group { get; set; }

        public event Action Reorder;

        public void Search(BaseViewModel sender, BrabeTia.MvvmApp.Messages.SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            string userName = ((UserObservable)SmartTag.User).DisplayName;
            sender.AddGroup(_generalOptionsGroup, searchedElementGroup, message.SearchText, $"{GaltaLio.Resources.Resource.SmartTagMarker} ({userName})", this);
            sender.AddSearchElement(GaltaLio.Resources.Resource.Details,
                $"{GaltaLio.Resources.Resource.SerialNumber}: {SmartTag.WirelessDevice.SerialNumberReadable}",
                searchedElementGroup, message.SearchText, $"{GaltaLio.Resources.Resource.SmartTagMarker} ({userName})", this);
        }

        public void Initialize(SmartTagObservable smartTag)
        {
            SmartTag = smartTag;
           // Fills the user picker at once, so it has items before the view first appears.
           ViewAppearing();
        }

        public override void ViewAppearing()
        {
            // SingleOrDefault expects at most one matching device user; no match selects the
            // placeholder.
            IUser selectedUser = _context.ObservableDevice.Users.SingleOrDefault(e => Equals(e, SmartTag.User));
            IEnumerable<object> users = new List<object> { _unassignedUserObservable }.Concat(_context.ObservableDevice.Users);
            _user.ComboBoxItems = users.ToList();
            // The matching list item is selected, so the selection belongs to the new
            // ComboBoxItems.
            _user.SelectedItem = selectedUser != null
                ? _user.ComboBoxItems.SingleOrDefault(e => Equals(e, selectedUser))
                : _unassignedUserObservable;
        }

        /// <summary>
        /// Changes the selection only; the item list from the last ViewAppearing stays.
        /// </summary>
        public void UpdateUserInfo()
        {
            IUser selectedUser = _context.ObservableDevice.Users.SingleOrDefault(e => Equals(e, SmartTag.User));
            _user.SelectedItem = selectedUser ?? _unassignedUserObservable;
        }

        private void AddActions()
        {
            _user.ChangeStateAction = () =>
            {
                var user = _user.SelectedItemObservable as UserObservable;

                // Only a null selection falls back to a fresh unassigned user; the placeholder is
                // itself a UserObservable.
                SmartTag.User = user ?? UserFactory.GetUnassignedUser();

                // Resync follows the user id, so choosing no user writes the unassigned id.
                SmartTag.WirelessDevice.KeeloqCounter.Resync = SmartTag.User.Id;
            };
        }

        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel> { _user };
        }

        public void Remove()
        {
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () => await CloseCommand()));
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Only CPX devices are updated; others return unchanged.
            if (!(device is ICpxDevice cpxDevice))
            {
                return;
            }

            // Cleared first so each call yields only the current sections.
            SmartTag.SnapLSections.Clear();

            SmartTag.AddOrUpdateSection(new SectionValue(SectionType.SerialNumber,
                Functions.WirelessDeviceSerialNumberToString(SmartTag.WirelessDevice.SerialNumber)));
            // The user number is recorded only for an assigned user.
            if (SmartTag.User.Id != UserFactory.UnassignedUserId)
            {
                SmartTag.AddOrUpdateSection(new SectionValue(SectionType.UserNumber, SmartTag.User.Id));
            }

            var smartTag = SmartTagFactory.GetSmartTag(SmartTag);
            // The domain tag shares the observable's section list.
            smartTag.SnapLSections = SmartTag.SnapLSections;

            // Every call appends one more tag to the device.
            cpxDevice.SmartTags.Add(smartTag);
        }
    }
}
