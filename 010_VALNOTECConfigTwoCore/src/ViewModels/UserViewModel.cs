/*
 * Edits one non-administrator user of the device configuration through a name item, a code item
 * and a category combo, plus a partitions group. The constructor builds the groups, wires each
 * item's ChangeStateAction to write its value back into User, and subscribes to partition-change
 * and validation messages. Initialize must be called before the view is used, because it binds the
 * UserObservable and hides items the device does not support. Removal is not done here: a message
 * is published for the user list to handle.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.Validators;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device.Properties;
using GaltaLio.Domain.Users;
using GaltaLio.Services;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.Linq;
using Resource = GaltaLio.Resources.Resource;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class UserViewModel : UserBaseViewModel
    {
        private readonly ComboBoxListItemModel _category;

        public UserViewModel(IMemoryMapService memoryMapService, IDataContext context) : base(memoryMapService, context)
        {
            // Only Regular and Guest are offered, so the Administrator category can never be
            // picked from this combo.
            _category = new ComboBoxListItemModel()
            {
                Text = Resource.Category,
                ComboBoxItems = new List<object>
               {
                   UserCategoryType.Regular,
                   UserCategoryType.Guest
               }
            };

            InitializeGroups();
            AddActions();
            // Strong subscriptions keep this view model reachable from the messenger until the
            // stored tokens are disposed.
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<BrabeTia.MvvmApp.Messages.ValidateMessage>(Validate, MvvmCross.Plugin.Messenger.MvxReference.Strong));
        }

        /// <summary>
        /// Only the access code decides validity; name and category are never checked.
        /// </summary>
        public override bool Validates => _code.Validates;

        private void Validate(BrabeTia.MvvmApp.Messages.ValidateMessage message)
        {
            // An empty name falls back to the default-name hint, so an error entry still
            // identifies the user, e.g. "Users -> " followed by the default name.
            var name = string.IsNullOrEmpty(_name.Value) ? _name.Hint : _name.Value;
            ValidatorAssistant.AddIfWrong(message, _code, $"{Resource.Users} -> {name}", this);
        }

        public void Initialize(UserObservable user)
        {
            // DeviceProperties is read before the Support checks below, which remove items for
            // features the device lacks.
            DeviceProperties = _context.CurrentContext.Properties;
            User = user;
            Init();
            if (!DeviceProperties.Support.UserName)
            {
                GeneralOptionsGroup.Items.Remove(_name);
            }
            if (!DeviceProperties.Support.UserCategory)
            {
                GeneralOptionsGroup.Items.Remove(_category);
            }
            _name.Value = user.Name;
            _name.Hint = user.GetDefaultName;
            _code.Value = user.Code;
            // The category is matched by value; a category not in the list, such as Administrator,
            // gives no match and SingleOrDefault leaves the selection null.
            _category.SelectedItem = _category.ComboBoxItems.Cast<object>().SingleOrDefault(e => (UserCategoryType)e == user.Category);
            RefreshPartitions();
        }

        /// <summary>
        /// Adds the actions.
        /// </summary>
        private void AddActions()
        {
            _name.ChangeStateAction = () =>
            {
                User.Name = _name.Value;
            };
            _category.ChangeStateAction = () =>
            {
                // Any selection that is not a UserCategoryType, including null, is stored as
                // Regular.
                User.Category = _category.SelectedItem is UserCategoryType userCategory ? userCategory : UserCategoryType.Regular;
            };
            _code.ChangeStateAction = () =>
            {
                User.Code = _code.Value;
            };
        }

        /// <summary>
        /// Partitionses the changed.
        /// </summary>
        /// <param name="message">The message.</param>
        private void PartitionsChanged(PartitionsChangedMessage message)
        {
            RefreshPartitions();
        }

        /// <summary>
        /// Initializes the groups.
        /// </summary>
        private void InitializeGroups()
        {
            GeneralOptionsGroup.Items = new List<ListItemModel>
            {
                _name,
                _code,
                _category
            };
            // The partitions group starts empty and is filled by RefreshPartitions, both on
            // Initialize and on every PartitionsChangedMessage.
            PartitionsGroup.Items = new List<ListItemModel>();
        }

        public void Remove()
        {
            // The callback closes this view and is invoked by the list only after the removal is
            // confirmed.
            _messenger.Publish(new RemoveUserMessage(this, User, async () =>
            {
                await CloseCommand();
            }));
        }
    }
}
