/*
 * Edits the administrator user. The constructor puts the name and code items into the general
 * group, hooks their change actions so every edit is written straight back to User, and subscribes
 * to partition changes. Initialize must run before any edit or partition message arrives, because
 * those handlers dereference User. It loads the user's name and code and gives the user arm and
 * disarm rights on every partition of the current device. RefreshPartitions turns the device's
 * partition ids into a contiguous flag list for PartitionInfo.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Partitions;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AdminViewModel : UserBaseViewModel
    {
        /// <summary>
        /// Only the code item decides whether the page validates; the name is never checked.
        /// </summary>
        public override bool Validates => _code.Validates;

        public AdminViewModel(IMemoryMapService memoryMapService, IDataContext context)
            : base(memoryMapService, context)
        {
            InitializeGroups();

            AddActions();

            // The strong reference keeps the handler subscribed even when nothing else holds this
            // view model, for as long as the token in _subscriptionTokens lives.
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvxReference.Strong));

        }

        private void Validate(BrabeTia.MvvmApp.Messages.ValidateMessage message)
        {
            ValidatorAssistant.AddIfWrong(message, _code,
                Resource.Users + " -> " + Resource.Admin, this);
        }

        public void Initialize(UserObservable user)
        {
            DeviceProperties = _context.CurrentContext.Properties;

            User = user;

            Init();

            // Without user-name support the name item leaves the general group, so only the code
            // row is shown; on a later call Remove finds nothing and changes nothing.
            if(!DeviceProperties.Support.UserName)
                GeneralOptionsGroup.Items.Remove(_name);

            _name.Value = user.Name;
            _name.Hint = Resource.Admin;

            _code.Value = user.Code;

            // The partition map is rebuilt from scratch, so earlier entries are dropped. Each
            // index from 0 to the device count minus one gets Arm|Disarm, so 4 partitions give
            // keys 0 to 3.
            User.Partitions.Clear();
            User.PartitionInfo = new List<ListItemPartitionModel>();

            int countPartitions = _context.CurrentContext.Counts.Partitions;
            for (int i = 0; i < countPartitions; i++)
            {
                User.Partitions.Add(i,
                    (byte)(PartitionsAccess.Arm | PartitionsAccess.Disarm));
            }

            ViewAppearing();
        }

        private void AddActions()
        {
            
            _name.ChangeStateAction = () =>
            {
                User.Name = _name.Value;
            };

            _code.ChangeStateAction = () =>
            {
                User.Code = _code.Value;
            };
        }

        private void PartitionsChanged(PartitionsChangedMessage obj)
        {
            RefreshPartitions();
        }

        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<BrabeTia.MvvmApp.Models.ListModels.ListItemModel>
            {
                _name, _code
            };

            PartitionsGroup.Items = new List<BrabeTia.MvvmApp.Models.ListModels.ListItemModel>();
        }

        protected override void RefreshPartitions()
        {
            ICpxDevice device = _context.CurrentContext as ICpxDevice;
            if (device != null)
            {
                // The sentinels -1 and -2 let the first partition set both bounds. With ids 2, 3
                // and 5, min is 2 and max is 5, giving [true, true, false, true], where the false
                // slot is the missing id 4. With no partitions the size is -2 - (-1) + 1 = 0, so
                // PartitionInfo is built from an empty list.
                int min = -1;
                int max = -2;
                foreach (var partition in device.Partitions)
                {
                    if (min == -1 || partition.Id < min)
                        min = partition.Id;
                    if (max == -2 || partition.Id > max)
                        max = partition.Id;
                }

                bool[] partitions = new bool[max - min + 1];
                foreach (var partition in device.Partitions)
                {
                    partitions[partition.Id - min] = true;
                }

                User.PartitionInfo = PartitionHelper.CreatePartitionInfo(partitions.ToList());
            }
        }
    }
}
