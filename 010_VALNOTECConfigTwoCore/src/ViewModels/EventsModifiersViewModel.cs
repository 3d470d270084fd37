/*
 * Shows and edits the event-modifier and Contact ID options of a device configuration. Initialize
 * fills checkbox and hex account rows from the memory map when a NewConfigurationMessage arrives,
 * and UpdateContext writes them back into a device's config. Other messenger messages drive
 * validation, search, and the saving and restoring of which account fields were left unset in a
 * temp file. RefreshPartitions keeps one account row per device partition; it runs on the GUI
 * thread when the view appears and during Initialize. Change actions on the system-account and
 * partition-account checkboxes decide which of the nested Contact ID rows are visible.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Partitions;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class EventsModifiersViewModel : BaseViewModel, IContextUpdater
    {
        #region Properties

        #region GroupListItems

        private GroupListItemModel _sendWithAllTestsGroup = new GroupListItemModel { Text = Resource.SendWithEveryTest };
        public GroupListItemModel SendWithAllTestsGroup
        {
            get => _sendWithAllTestsGroup;
            set => SetProperty(ref _sendWithAllTestsGroup, value);
        }

        private GroupListItemModel _sendWithEventsGroup = new GroupListItemModel { Text = Resource.SendWithEvents };
        public GroupListItemModel SendWithEventsGroup
        {
            get => _sendWithEventsGroup;
            set => SetProperty(ref _sendWithEventsGroup, value);
        }

        private GroupListItemModel _contactIdGroup = new GroupListItemModel { Text = Resource.ContactId };
        public GroupListItemModel ContactIdGroup
        {
            get => _contactIdGroup;
            set => SetProperty(ref _contactIdGroup, value);
        }

        #endregion

        #region ListItems

        /// <summary>
        /// The first four checkboxes belong to the every-test group and the next four, with the
        /// same texts, to the events group. They are separate instances because each group is read
        /// from and written to its own memory map parameter.
        /// </summary>
        private readonly CheckableListItemModel _isPowerSupplyVoltage = new CheckableListItemModel { Text = Resource.PowerSupplyVoltage };
        private readonly CheckableListItemModel _isGsmStatus = new CheckableListItemModel { Text = Resource.GsmStatus };
        private readonly CheckableListItemModel _isSignalQuality = new CheckableListItemModel { Text = Resource.SignalQuality };
        private readonly CheckableListItemModel _isBatteryVoltage = new CheckableListItemModel { Text = Resource.BatteryVoltage };
        private readonly CheckableListItemModel _isEventsPowerSupplyVoltage = new CheckableListItemModel { Text = Resource.PowerSupplyVoltage };
        private readonly CheckableListItemModel _isEventsGsmStatus = new CheckableListItemModel { Text = Resource.GsmStatus };
        private readonly CheckableListItemModel _isEventsSignalQuality = new CheckableListItemModel { Text = Resource.SignalQuality };
        private readonly CheckableListItemModel _isEventsBatteryVoltage = new CheckableListItemModel { Text = Resource.BatteryVoltage };
        private readonly CheckableListItemModel _isSystemAccount = new CheckableListItemModel { Text = Resource.SystemAccount };
        /// <summary>
        /// Starts empty and hidden. The system-account change action shows it only while that box
        /// is checked. Its label is AcnNumberTemplate with "0" in place of {0}.
        /// </summary>
        private readonly HexTextListItemModel _systemAccountNumber = new HexTextListItemModel(4)
        {
            Text = Resource.AcnNumberTemplate.Replace("{0}", "0").Replace("{1}", Resource.AccountSystemNumber),
            Value = string.Empty,
            IsVisible = false,
            ValueRegexAction = Functions.IsHexCodeText,
            Hint = Resource.AcnSystemHint
        };
        /// <summary>
        /// Its Items hold the per-partition account rows, one HexTextListItemModel per partition,
        /// with Id equal to the partition Id.
        /// </summary>
        private readonly CheckableListItemModel _isPartitionAccounts = new CheckableListItemModel
        {
            Text = Resource.PartitionAccounts,
            IsVisible = false
        };
        private readonly CheckableListItemModel _isSendSystemEventsToAllAccounts = new CheckableListItemModel
        {
            Text = Resource.SendSystemEventsToAllAccounts,
            IsVisible = false
        };

        #endregion

        /// <summary>
        /// True once at least one partition row exists. The visibility rules use it, so the
        /// partition-accounts and send-to-all rows stay hidden when there are no partitions.
        /// </summary>
        private bool _isAnyPartitions => _isPartitionAccounts.Items.Count > 0;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;
        /// <summary>
        /// Set by Initialize and read by UpdateContext, so UpdateContext needs Initialize to have
        /// run first.
        /// </summary>
        public DeviceSupportedProperties Support { get; set; }

        #endregion

        #region Constructor

        public EventsModifiersViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;

            Title = Resource.EventsModifiers;
            // The groups get their items and the checkboxes get their actions before the
            // subscriptions below, so a message that calls Initialize finds a complete item tree.
            InitializeGroups();
            AddActions();

            // Each token is kept in _subscriptionTokens, and the strong references keep these
            // handlers alive as long as the tokens are held.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<PrepareTempFileMessage>(PrepareTempFile, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<InitializeTempFileMessage>(InitializeTempFile, MvxReference.Strong));
        }

        /// <summary>
        /// Records which account fields have no usable value, so InitializeTempFile can blank them
        /// again later. -1 marks the system account and never collides with partition row Ids,
        /// which start at 0. The system number counts as unset only when it is empty. Partition
        /// rows count when Validates is false. Example: an empty system number and an invalid row
        /// with Id 2 give [-1, 2].
        /// </summary>
        private void PrepareTempFile(PrepareTempFileMessage message)
        {
            List<int> notSetAcnNumbers = new List<int>();

            if (string.IsNullOrEmpty(_systemAccountNumber.Value))
            {
                notSetAcnNumbers.Add(-1);
            }

            foreach (ListItemModel item in _isPartitionAccounts.Items)
            {
                if (item is HexTextListItemModel tli)
                {
                    if (!tli.Validates)
                    {
                        notSetAcnNumbers.Add(tli.Id);
                    }
                }
            }

            message.TempFileModel.NotSetAcnNumbers = notSetAcnNumbers;
        }

        /// <summary>
        /// Reverses PrepareTempFile: each field listed in the temp file is emptied, whatever value
        /// was loaded meanwhile. A null message, model or list leaves every field unchanged.
        /// </summary>
        private void InitializeTempFile(InitializeTempFileMessage message)
        {
            List<int> notSetAcnNumbers = message?.TempFileModel?.NotSetAcnNumbers;

            if (notSetAcnNumbers is null)
            {
                return;
            }

            if (notSetAcnNumbers.Contains(-1))
            {
                _systemAccountNumber.Value = string.Empty;
            }

            foreach (ListItemModel item in _isPartitionAccounts.Items)
            {
                if (item is HexTextListItemModel tli)
                {
                    if (notSetAcnNumbers.Contains(tli.Id))
                    {
                        tli.Value = string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Collects matches for the search text from all three groups under one header equal to
        /// this view's Title, then appends that group to the message's results.
        /// </summary>
        private void Search(SearchMessage message)
        {
            SearchedElementsGroup searchedElements = new SearchedElementsGroup { Header = Title };

            SearchAssistant.AddGroup(this, SendWithAllTestsGroup, searchedElements, message.SearchText, null, null);
            SearchAssistant.AddGroup(this, SendWithEventsGroup, searchedElements, message.SearchText, null, null);
            SearchAssistant.AddGroup(this, ContactIdGroup, searchedElements, message.SearchText, null, null);

            message.SearchElementsGroups.Add(searchedElements);
        }

        /// <summary>
        /// The system account number is always checked. Partition rows are checked only while the
        /// partition-accounts row is visible, which means the system account is checked and
        /// partitions exist.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            message.AddIfWrong(_systemAccountNumber, Resource.EventsModifiers + " -> " + Resource.SystemAccount, this);

            if (_isPartitionAccounts.IsVisible)
            {
                foreach (ListItemModel item in _isPartitionAccounts.Items)
                {
                    message.AddIfWrong(item as HexTextListItemModel, Resource.EventsModifiers + " -> " + Resource.PartitionAccounts, this);
                }
            }
        }

        /// <summary>
        /// Partitions may have changed while the view was hidden, so the rows are rebuilt on the
        /// GUI thread each time it appears.
        /// </summary>
        public override void ViewAppearing()
        {
            WindowHelper.ExecuteOnGuiThread(RefreshPartitions);
        }

        /// <summary>
        /// Works in three passes. It relabels rows whose partition still exists, removes rows
        /// without a partition, then adds rows for partitions that have none. Example: rows 0, 1, 2
        /// and partitions 0, 2, 3 give row 1 removed, row 3 added, and row 0 labelled with 1.
        /// </summary>
        private void RefreshPartitions()
        {
            List<HexTextListItemModel> unallowed = new List<HexTextListItemModel>();
            foreach (HexTextListItemModel item in _isPartitionAccounts.Items.OfType<HexTextListItemModel>())
            {
                short itemId = (short)item.Id;

                // Single below throws if two partitions share an Id. The Count check only guards
                // against there being none.
                if (_context.ObservableDevice.Partitions.Count(p => p.Id == itemId) > 0)
                {
                    // {0} gets the partition Id plus one, so partition 0 is shown as number 1. {2}
                    // gets the partition's display name.
                    item.Text = Resource.AcnNumberTemplate.Replace("{0}", (_context.ObservableDevice.Partitions.Single(x => x.Id == itemId).Id + 1).ToString()).Replace("{1}", Resource.AccountPartitionNumber)
                                                                                         .Replace("{2}", _context.ObservableDevice.Partitions.Single(x => x.Id == itemId).DisplayName);
                }
                else
                {
                    unallowed.Add(item);
                }
            }

            // Removal happens after the loop because removing from Items while enumerating it
            // would invalidate the enumerator.
            foreach (HexTextListItemModel item in unallowed)
            {
                _ = _isPartitionAccounts.Items.Remove(item);
            }

            foreach (IPartition partition in _context.ObservableDevice.Partitions)
            {
                if (_isPartitionAccounts.Items.Count(x => x.Id == partition.Id) <= 0)
                {
                    // A new row starts empty and is visible only if partition accounts are
                    // currently checked.
                    _isPartitionAccounts.Items.Add(new HexTextListItemModel(4)
                    {
                        Text = Resource.AcnNumberTemplate.Replace("{0}", (partition.Id + 1).ToString()).Replace("{1}", Resource.AccountPartitionNumber)
                                                        .Replace("{2}", partition.DisplayName),
                        Id = partition.Id,
                        Value = string.Empty,
                        ValueRegexAction = Functions.IsHexCodeText,
                        IsVisible = _isPartitionAccounts.CheckedObservable,
                        Hint = Resource.AcnPartitionHint
                    });
                }
            }

            // Replaces Items with a new list holding only the hex rows, which drops any other item
            // type.
            _isPartitionAccounts.Items = new List<ListItemModel>(_isPartitionAccounts.Items.OfType<HexTextListItemModel>());

            // Visibility is recomputed here because the partition count may have changed.
            _isPartitionAccounts.IsVisible = _isSystemAccount.Checked && _isAnyPartitions;
            _isSendSystemEventsToAllAccounts.IsVisible = _isPartitionAccounts.Checked && _isAnyPartitions;
        }

        /// <summary>
        /// Builds the item tree. The system-account checkbox owns the system number, the
        /// partition-accounts checkbox and the send-to-all checkbox as children, and ContactIdGroup
        /// holds only the system-account checkbox.
        /// </summary>
        private void InitializeGroups()
        {
            SendWithAllTestsGroup.Items = new List<ListItemModel>
            {
                _isPowerSupplyVoltage,
                _isGsmStatus,
                _isSignalQuality,
                _isBatteryVoltage
            };

            SendWithEventsGroup.Items = new List<ListItemModel>
            {
                _isEventsPowerSupplyVoltage,
                _isEventsGsmStatus,
                _isEventsSignalQuality,
                _isEventsBatteryVoltage
            };

            _isSystemAccount.Items = new List<ListItemModel>
            {
                _systemAccountNumber,
                _isPartitionAccounts,
                _isSendSystemEventsToAllAccounts
            };

            ContactIdGroup.Items = new List<ListItemModel>
            {
                _isSystemAccount
            };
        }

        /// <summary>
        /// Visibility rules: the system number follows the system-account box. The
        /// partition-accounts row also needs at least one partition. The send-to-all row follows
        /// the partition-accounts box and also needs partitions.
        /// </summary>
        private void AddActions()
        {
            // Unchecking the system account hides the partition-accounts row but does not uncheck
            // it, so send-to-all keeps the visibility that its own rule gives.
            _isSystemAccount.ChangeStateAction = new System.Action(() =>
            {
                _systemAccountNumber.IsVisible = _isSystemAccount.Checked;
                _isPartitionAccounts.IsVisible = _isSystemAccount.Checked && _isAnyPartitions;
                _isSendSystemEventsToAllAccounts.IsVisible = _isPartitionAccounts.Checked && _isAnyPartitions;
            });

            _isPartitionAccounts.ChangeStateAction = new System.Action(() =>
            {
                _isSendSystemEventsToAllAccounts.IsVisible = _isPartitionAccounts.Checked && _isAnyPartitions;
            });
        }

        /// <summary>
        /// Runs on each new configuration. The test and event flags are always loaded, and the
        /// Contact ID options only when the device supports them.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            GaltaLio.Domain.MemoryMap.Config config = _context.CurrentContext.Config;
            Support = _context.CurrentContext.Properties.Support;

            CpxSendWithEveryTestModifiers sendWithEvery = _memoryMapService.GetParam<CpxSendWithEveryTestModifiers>(config);

            _isPowerSupplyVoltage.Checked = sendWithEvery.IsPowerSupplyVoltage;
            _isGsmStatus.Checked = sendWithEvery.IsGsmStatus;
            _isSignalQuality.Checked = sendWithEvery.IsSignalQuality;
            _isBatteryVoltage.Checked = sendWithEvery.IsBatteryVoltage;

            CpxSendWithEveryEventModifiers sendWithEveryEvent = _memoryMapService.GetParam<CpxSendWithEveryEventModifiers>(config);

            _isEventsPowerSupplyVoltage.Checked = sendWithEveryEvent.IsPowerSupplyVoltage;
            _isEventsGsmStatus.Checked = sendWithEveryEvent.IsGsmStatus;
            _isEventsSignalQuality.Checked = sendWithEveryEvent.IsSignalQuality;
            _isEventsBatteryVoltage.Checked = sendWithEveryEvent.IsBatteryVoltage;

            if (Support.ContactId)
            {
                CpxContactIdOptions contactIdOptions = _memoryMapService.GetParam<CpxContactIdOptions>(config);

                _isSystemAccount.Checked = contactIdOptions.IsSystemAccount;
                _isPartitionAccounts.Checked = contactIdOptions.IsPartitionAccounts;

                // Visibility here ignores the partition count. The later RefreshPartitions applies
                // the full rule.
                _isSendSystemEventsToAllAccounts.IsVisible = _isPartitionAccounts.Checked;
                _isSendSystemEventsToAllAccounts.Checked = contactIdOptions.IsSendSystemEventsToAllAccounts;

                // The stored system account number is loaded only when the system account is
                // enabled. Otherwise the field is left empty.
                _systemAccountNumber.Value = _isSystemAccount.Checked ? _memoryMapService.GetParam<CpxCidAcn0>(config).Value.ToHexString() : string.Empty;

                // Clearing first makes RefreshPartitions rebuild the rows from the device's
                // current partitions.
                _isPartitionAccounts.Items.Clear();

                WindowHelper.ExecuteOnGuiThread(() =>
                {
                    RefreshPartitions();
                });

                // acnList copies whatever rows exist when the call above returns. The loop then
                // puts one row per partition count at position i, replacing or appending. Example:
                // a count of 4 with 2 existing rows replaces positions 0 and 1 and appends rows 2
                // and 3.
                List<ListItemModel> acnList = new List<ListItemModel>(_isPartitionAccounts.Items);

                for (int i = 0; i < _context.CurrentContext.Counts.Partitions; i++)
                {
                    string acnnumber = _memoryMapService.GetParam<CpxCidAcn>(config, i).Value.ToHexString();

                    // These rows have no Text. RefreshPartitions labels them when the view next
                    // appears.
                    HexTextListItemModel item = new HexTextListItemModel(4)
                    {
                        Id = i,
                        Value = _isPartitionAccounts.CheckedObservable ? acnnumber : string.Empty,
                        ValueRegexAction = Functions.IsHexCodeText,
                        IsVisible = _isPartitionAccounts.CheckedObservable,
                        Hint = Resource.AcnPartitionHint
                    };

                    if (acnList.Count > i)
                    {
                        acnList[i] = item;
                    }
                    else
                    {
                        acnList.Add(item);
                    }
                }

                _isPartitionAccounts.Items = acnList;
            }
        }

        #endregion

        #region IContextUpdater

        /// <summary>
        /// Each parameter is read, changed and written back, so fields of it that this view does
        /// not edit keep the values GetParam returned.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            CpxSendWithEveryTestModifiers sendWithEvery = _memoryMapService.GetParam<CpxSendWithEveryTestModifiers>(device.Config);

            sendWithEvery.IsPowerSupplyVoltage = _isPowerSupplyVoltage.Checked;
            sendWithEvery.IsGsmStatus = _isGsmStatus.Checked;
            sendWithEvery.IsSignalQuality = _isSignalQuality.Checked;
            sendWithEvery.IsBatteryVoltage = _isBatteryVoltage.Checked;

            _memoryMapService.SetParam(device.Config, sendWithEvery);

            CpxSendWithEveryEventModifiers sendWithEveryEvent = _memoryMapService.GetParam<CpxSendWithEveryEventModifiers>(device.Config);

            sendWithEveryEvent.IsPowerSupplyVoltage = _isEventsPowerSupplyVoltage.Checked;
            sendWithEveryEvent.IsGsmStatus = _isEventsGsmStatus.Checked;
            sendWithEveryEvent.IsSignalQuality = _isEventsSignalQuality.Checked;
            sendWithEveryEvent.IsBatteryVoltage = _isEventsBatteryVoltage.Checked;

            _memoryMapService.SetParam(device.Config, sendWithEveryEvent);

            if (Support.ContactId)
            {
                CpxContactIdOptions contactIdOptions = _memoryMapService.GetParam<CpxContactIdOptions>(device.Config);

                contactIdOptions.IsSystemAccount = _isSystemAccount.Checked;
                contactIdOptions.IsPartitionAccounts = _isPartitionAccounts.Checked;
                contactIdOptions.IsSendSystemEventsToAllAccounts = _isSendSystemEventsToAllAccounts.Checked;

                _memoryMapService.SetParam(device.Config, contactIdOptions);

                // When validates is false the account numbers are written whatever they hold.
                // Otherwise a field that fails FieldValidates is skipped, and the config keeps its
                // earlier value.
                if (!validates || _systemAccountNumber.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxCidAcn0>(device.Config, _systemAccountNumber.Value.HexToUShort());
                }

                // Row Id is used as the CpxCidAcn index, the same index Initialize read from, so
                // each row writes back to its own partition slot.
                foreach (TextListItemModel item in _isPartitionAccounts.Items)
                {
                    if (!validates || item.FieldValidates())
                    {
                        ushort value = item.Value.HexToUShort();
                        _memoryMapService.SetParam<CpxCidAcn>(device.Config, value, item.Id);
                    }
                }
            }

            _logger.Info($"{this} updated context");
        }

        #endregion
    }
}
