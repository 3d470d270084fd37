/*
 * Lets the user choose which smart tags and remote controllers are assigned to CallerUser. Prepare
 * makes a checkable item for each tag or remote. An item starts checked when the device's User is
 * CallerUser. AddCommand closes with the devices left checked. CallerUser should be set before
 * Prepare, because the comparison reads it.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddDeviceToUserViewModel : BaseDialogViewModel<IEnumerable<object>, IEnumerable<object>>
    {
        private IList<ListItemModel> _devicesListGroup;
        /// <summary>
        /// Links each device to its item so checked items can be turned back into devices; a
        /// duplicate device makes Add throw.
        /// </summary>
        private Dictionary<object,CheckableListItemModel> _checkingDevices;

        public IList<ListItemModel> DevicesListGroup
        {
            get => _devicesListGroup;
            set => SetProperty(ref _devicesListGroup, value);
        }

        public IUser CallerUser { get; set; }

        public override void Prepare(IEnumerable<object> parameter)
        {
            Title = Resource.DevicesList;
            DevicesListGroup = new List<ListItemModel>();
            _checkingDevices = new Dictionary<object, CheckableListItemModel>();

            foreach (var device in parameter)
            {
                var item = new CheckableListItemModel
                {
                    Text = device.ToString()
                };

                if (device is ISmartTag tag)
                {
                    // With interface-typed operands, == is reference equality, so only the same
                    // user instance counts. A null CallerUser checks every device that has no
                    // user.
                    item.Checked = tag.User == CallerUser;
                    _checkingDevices.Add(tag, item);
                    DevicesListGroup.Add(item);

                    // An object that is both a tag and a remote is listed once, as a tag.
                    continue;
                }

                if (device is IRemoteController remote)
                {
                    item.Checked = remote.User == CallerUser;
                    _checkingDevices.Add(remote, item);
                    DevicesListGroup.Add(item);
                }
            }
        }

        public async void AddCommand()
        {
            // Deferred query, so Checked is read when the caller enumerates the returned sequence.
            var selectedValues = _checkingDevices
                .Where(kv => kv.Value.Checked)
                .Select(kv => kv.Key);
            await CloseCommand(selectedValues);
        }
    }
}
