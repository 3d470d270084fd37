/*
 * Edits one remote controller through a user picker and one function picker per button, then
 * writes the result into a CPX device configuration. Initialize fills the button pickers from the
 * functions the current context offers. ViewAppearing refreshes the user list and narrows button
 * choices to outputs that exist. The pickers' change callbacks copy selections back into the
 * RemoteController observable. Initialize, UpdateButtonsFunctions and SetButtonFunctions share the
 * _noActions flag so that refilling pickers does not write back half-built state. UpdateContext
 * turns the observable into memory map parameters and SnapL sections, and adds a controller to the
 * device.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Services;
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
    public class RemoteControllerViewModel : BaseViewModel, IOrderedViewModel<uint>, IGroupedModel, IInitializableViewModel<RemoteControllerObservable>, ISearchViewModel,
        IContextUpdater
    {
        private GroupListItemModel _generalOptionsGroup;
        private GroupListItemModel _buttonFunctionsGroup;
        private RemoteControllerObservable _remoteController;
        private readonly ComboBoxListItemModel _user;
        /// <summary>
        /// One picker per entry of RemoteController.ButtonFunctions, in the same order; picker i
        /// edits function i.
        /// </summary>
        private ComboBoxWithIconItemModel[] _buttons;
        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;
        /// <summary>
        /// Placeholder user listed first in the user picker and selected whenever the controller's
        /// user is not among the device users.
        /// </summary>
        private readonly IUser _unassignedUserObservable;
        /// <summary>
        /// While true, SetButtonFunctions returns at once, so pickers can be filled or reselected
        /// without copying values back to the controller.
        /// </summary>
        private bool _noActions;

        public RemoteControllerViewModel(IDataContext context, IMemoryMapService memoryMapService)
        {
            _context = context;
            _memoryMapService = memoryMapService;
            _generalOptionsGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.Details };
            _buttonFunctionsGroup = new GroupListItemModel { Text = GaltaLio.Resources.Resource.ButtonsFunctions };
            _user = new ComboBoxListItemModel { Text = GaltaLio.Resources.Resource.User };
            // Created once with id 0 and reused by every user list refresh.
            _unassignedUserObservable = new UserObservable(UserFactory.GetUnassignedUser(), 0, context.ObservableDevice.Support.A1D8UserIds);
            Group = new ModelGroup { GroupId = (long)GroupType.Remote, GroupTitle = Functions.EnumDescriptionToString(GroupType.Remote) };
            // Only the user callback is wired here; button callbacks are attached per picker in
            // Initialize, once the button count is known.
            AddActions();
        }

        public GroupListItemModel GeneralOptionsGroup
        {
            get => _generalOptionsGroup;
            set => SetProperty(ref _generalOptionsGroup, value);
        }

        public GroupListItemModel ButtonFunctionsGroup
        {
            get => _buttonFunctionsGroup;
            set => SetProperty(ref _buttonFunctionsGroup, value);
        }

        public RemoteControllerObservable RemoteController
        {
            get => _remoteController;
            set => SetProperty(ref _remoteController, value);
        }

        public override string Title => ((UserObservable)RemoteController.User)?.DisplayName;

        public uint OrderKey => RemoteController.Id;

        public ModelGroup Group { get; set; }

        public event Action Reorder;

        public void Search(BaseViewModel sender, BrabeTia.MvvmApp.Messages.SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
            string userName = ((UserObservable)RemoteController.User).DisplayName;
            sender.AddGroup(_generalOptionsGroup, searchedElementGroup, message.SearchText, $"{GaltaLio.Resources.Resource.RemoteController} ({userName})", this);
            sender.AddGroup(_buttonFunctionsGroup, searchedElementGroup, message.SearchText, $"{GaltaLio.Resources.Resource.RemoteController} ({userName})", this);
            sender.AddSearchElement(GaltaLio.Resources.Resource.Details,
                $"{GaltaLio.Resources.Resource.SerialNumber}: {RemoteController.WirelessDevice.SerialNumberReadable}",
                searchedElementGroup, message.SearchText, $"{GaltaLio.Resources.Resource.RemoteController} ({userName})", this);
        }

        public void Initialize(RemoteControllerObservable remoteController)
        {
            RemoteController = remoteController;

            // Sized by the controller's own function list, which can be longer than
            // CpxRemoteControllerButtons.MaxButtons; SetButtonFunctions handles the excess.
            _buttons = new ComboBoxWithIconItemModel[remoteController.ButtonFunctions.Length];

            IList<string> buttonImageNames = remoteController.ButtonImageNames;
            // Copied into a new list so every picker shares one snapshot of the available
            // functions.
            var buttonFunctions = new List<UniversalValue>(_context.CurrentContext.Properties.RemoteControlButtonFunctionsAvailable);
            _noActions = true;
            for (var i = 0; i < _buttons.Length; i++)
            {
                // Buttons beyond the image name list use NoneImage, e.g. 5 functions and 3 image
                // names give NoneImage to buttons 3 and 4.
                var buttonImageName = i < buttonImageNames.Count ? buttonImageNames[i] : "NoneImage";

                _buttons[i] = new ComboBoxWithIconItemModel()
                {
                    ComboBoxItems = buttonFunctions.Cast<object>().ToList(),
                    IconResourceName = buttonImageName,
                    IsSvgImage = true
                };

                // Nop stays selected unless the stored function's value is among the available
                // ones.
                _buttons[i].SelectedItem = GaltaLio.Domain.RemoteController.ButtonFunction.Nop;
                UniversalValue buttonFunction = remoteController.ButtonFunctions[i];
                if (UniversalValuesList.ContainsValue(buttonFunction.Value, buttonFunctions))
                {
                    // Matching is by Value, so the picker holds the instance from the available
                    // list rather than the controller's own object.
                    UniversalValue availableFunction = buttonFunctions.FirstOrDefault(e => e.Value == buttonFunction.Value);
                    if (availableFunction != null)
                    {
                        _buttons[i].SelectedItem = availableFunction;
                    }
                }

                // Attached after the selection is set and while _noActions is still true, so setup
                // does not write back.
                _buttons[i].ChangeStateAction = SetButtonFunctions;
            }
            _noActions = false;

            InitializeGroups();
            // The user list is also filled here, not only in ViewAppearing, so the picker has
            // items before the view first shows.
            UpdateSelectedUser();
        }

        private void SetButtonFunctions()
        {
            if (_noActions)
            {
                return;
            }
            int maxButtons = CpxRemoteControllerButtons.MaxButtons;

            // Number of buttons past the CPX limit, clamped at zero; e.g. 6 buttons with a limit
            // of 4 give 2 extra slots, and 3 buttons give an empty array.
            int num = _buttons.Length - maxButtons;
            if (num < 0)
            {
                num = 0;
            }

            // Extras default to Nop, so a null picker leaves its slot as no action.
            UniversalValue[] extraButtonsFunctions = new UniversalValue[num];
            for (var i = 0; i < num; i++)
            {
                extraButtonsFunctions[i] = GaltaLio.Domain.RemoteController.ButtonFunction.Nop;
            }

            for (var i = 0; i < _buttons.Length; i++)
            {
                if (_buttons[i] == null) continue;
                // Any picker change rewrites the whole function list; a picker with nothing
                // selected is stored as Nop.
                UniversalValue buttonFunction = _buttons[i].SelectedItemObservable != null
                    ? (UniversalValue)_buttons[i].SelectedItemObservable
                    : GaltaLio.Domain.RemoteController.ButtonFunction.Nop;
                if (i < maxButtons)
                {
                    RemoteController.ButtonFunctions[i] = buttonFunction;
                    continue;
                }

                // Buttons past the limit go both into ButtonFunctions and into the extra array at
                // index i minus the limit, e.g. button 5 with a limit of 4 lands at extra index 1.
                RemoteController.ButtonFunctions[i] = buttonFunction;
                extraButtonsFunctions[i - maxButtons] = buttonFunction;
            }

            // Only wireless devices implementing IRemoteWithExtraButtons receive the extras.
            if (RemoteController.WirelessDevice is IRemoteWithExtraButtons remoteWirelessDevice)
            {
                remoteWirelessDevice.ExtraButtonsFunctions = extraButtonsFunctions;
            }
        }

        public override void ViewAppearing()
        {
            UpdateSelectedUser();
            // Runs after the user refresh on every appearance, so button choices follow the
            // device's current outputs.
            UpdateButtonsFunctions();
        }

        private void UpdateSelectedUser()
        {
            // SingleOrDefault expects at most one device user equal to the controller's user; no
            // match selects the placeholder.
            IUser selectedUser = _context.ObservableDevice.Users.SingleOrDefault(e => Equals(e, RemoteController.User));
            IEnumerable<object> users = new List<object> { _unassignedUserObservable }.Concat(_context.ObservableDevice.Users);
            _user.ComboBoxItems = users.ToList();
            // The item taken from ComboBoxItems is selected, so the selection is an element of the
            // list just assigned.
            _user.SelectedItem = selectedUser != null
                ? _user.ComboBoxItems.SingleOrDefault(e => Equals(e, selectedUser))
                : _unassignedUserObservable;
        }

        private void UpdateButtonsFunctions()
        {
            List<UniversalValue> buttonFunctions = _context.CurrentContext.Properties.RemoteControlButtonFunctionsAvailable;
            // Output numbers as used in function names: a wired output is Id plus 1, and wireless
            // outputs follow at Id plus wired count plus 1. E.g. with 8 wired outputs, wireless Id
            // 2 becomes 11, keeping Out11On and Out11Off.
            IEnumerable<int> offlinesInts = _context.ObservableDevice.WirelessOutputs.Select(wo => wo.Id + _context.CurrentContext.Counts.WiredOutputs + 1).Concat(_context.ObservableDevice.WiredOutputs.Select(wo => wo.Id + 1));
            var auxButtonFunctions = new List<object>();
            for (var i = 0; i < buttonFunctions.Count; i++)
            {
                var buttonFunctionName = buttonFunctions[i].Name;
                // Functions not named after an output are always kept.
                if (!buttonFunctionName.StartsWith("Out"))
                {
                    auxButtonFunctions.Add(buttonFunctions[i]);
                    continue;
                }

                foreach (var offlineInt in offlinesInts)
                {
                    if (buttonFunctionName == $"Out{offlineInt}On" || buttonFunctionName == $"Out{offlineInt}Off")
                    {
                        auxButtonFunctions.Add(buttonFunctions[i]);
                    }
                }
            }

            // Write back is suppressed while pickers are refilled and reselected.
            _noActions = true;
            for (var i = 0; i < _buttons.Length; i++)
            {
                UniversalValue actualSelectedItem = (UniversalValue)_buttons[i].SelectedItemObservable;
                _buttons[i].ComboBoxItems = auxButtonFunctions;
                // A previous choice missing from the filtered list becomes Nop; Contains compares
                // with Equals.
                _buttons[i].SelectedItem = auxButtonFunctions.Contains(actualSelectedItem) ? actualSelectedItem : GaltaLio.Domain.RemoteController.ButtonFunction.Nop;
            }
            _noActions = false;
        }

        /// <summary>
        /// Changes only the selection and leaves the item list as UpdateSelectedUser last built it.
        /// </summary>
        public void UpdateUserInfo()
        {
            IUser selectedUser = _context.ObservableDevice.Users.SingleOrDefault(e => Equals(e, RemoteController.User));
            _user.SelectedItem = selectedUser ?? _unassignedUserObservable;
        }

        private void AddActions()
        {
            _user.ChangeStateAction = () =>
            {
                var user = _user.SelectedItemObservable as UserObservable;

                // Only a null selection falls back to a new unassigned user; the placeholder is
                // itself a UserObservable and is stored as is.
                RemoteController.User = user ?? UserFactory.GetUnassignedUser();
            };
        }

        private void InitializeGroups()
        {
            // Items lists are replaced rather than appended, so a repeated Initialize does not
            // duplicate entries.
            GeneralOptionsGroup.Items = new List<ListItemModel> { _user };

            ButtonFunctionsGroup.Items = new List<ListItemModel> { };
            foreach (ComboBoxWithIconItemModel item in _buttons)
            {
                ButtonFunctionsGroup.Items.Add(item);
            }
        }

        public void Remove()
        {
            // Removal is requested through the messenger; the supplied callback closes this view
            // when the receiver runs it.
            _messenger.Publish(new RemoveDeviceMessage(this, this, async () => await CloseCommand()));
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Only CPX devices are updated; any other device returns unchanged.
            if (!(device is ICpxDevice cpxDevice))
            {
                return;
            }

            // The controller Id serves as the module index for both memory map parameters.
            var module = (int)RemoteController.Id;
            // Sections are rebuilt from scratch on every call.
            RemoteController.SnapLSections.Clear();

            RemoteController.AddOrUpdateSection(new SectionValue(SectionType.SerialNumber,
                Functions.WirelessDeviceSerialNumberToString(RemoteController.WirelessDevice.SerialNumber)));
            // The user number section is written only for an assigned user.
            if (RemoteController.User.Id != UserFactory.UnassignedUserId)
            {
                RemoteController.AddOrUpdateSection(new SectionValue(SectionType.UserNumber, RemoteController.User.Id));
            }

            CpxRemoteControllerUserNumber param =
                _memoryMapService.GetParam<CpxRemoteControllerUserNumber>(device.Config, module);

            // A user that is not a UserObservable is written as
            // RemoteControllerFactory.NotAssigned.
            param.Value = (RemoteController.User as UserObservable)?.Id ?? RemoteControllerFactory.NotAssigned;

            _memoryMapService.SetParam(device.Config, param);

            var param2 = _memoryMapService.GetParam<CpxRemoteControllerButtons>(device.Config, module);

            // Only the first MaxButtons functions fit the parameter; extra buttons reach the
            // device only through sections.
            for (var i = 0; i < _buttons.Length && i < CpxRemoteControllerButtons.MaxButtons; i++)
            {
                UniversalValue buttonFunction = RemoteController.ButtonFunctions[i];
                param2.SetValue(i, (byte)buttonFunction.Value);
            }

            // Slots with no button are padded with Nop, e.g. 3 buttons and a limit of 4 set slot 3
            // to Nop.
            for (var i = _buttons.Length; i < CpxRemoteControllerButtons.MaxButtons; i++)
            {
                param2.SetValue(i, (byte)GaltaLio.Domain.RemoteController.ButtonFunction.Nop.Value);
            }

            _memoryMapService.SetParam(device.Config, param2);

            // Read after SetParam, so the masked section carries the value just stored.
            RemoteController.AddOrUpdateSection(new SectionValue(SectionType.RemoteFunctionsMasked, param2.Value));

            // One RemoteFunction section per button, extras included, numbered from 1.
            for (var i = 0; i < RemoteController.ButtonFunctions.Length; i++)
            {
                RemoteController.SnapLSections.Add(new SectionValue(SectionType.RemoteFunction, i + 1,
                    RemoteController.ButtonFunctions[i].Value));
            }

            // The sync number is recorded only when the counter has a sync value and the device
            // has a radio type.
            if (RemoteController.WirelessDevice.KeeloqCounter.Sync != 0 &&
                RemoteController.WirelessDevice.RadioType != RadioType.None)
            {
                RemoteController.AddOrUpdateSection(new SectionValue(SectionType.SyncNumber,
                    RemoteController.WirelessDevice.KeeloqCounter.Sync));
            }

            var remoteController =
                RemoteControllerFactory.GetRemoteController(RemoteController);
            // The domain controller shares the observable's section list instance.
            remoteController.SnapLSections = RemoteController.SnapLSections;

            // Every call appends one more controller to the device list.
            cpxDevice.RemoteControllers.Add(remoteController);
        }
    }
}
