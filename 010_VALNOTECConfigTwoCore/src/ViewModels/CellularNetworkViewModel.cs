/*
 * Shows a device's cellular network settings as a tree of list-item models and moves their values
 * between those models and the device configuration through the memory map service. The
 * constructor builds the items, nests them in three top-level groups, wires edit actions and
 * subscribes to messenger messages for loading, validation, search and clearing. Initialize loads
 * every control from the current config, and UpdateContext writes them back into a device's config
 * once IsShown is true. Address and port edits and the backup toggle are copied at once into the
 * shared _channel, which DualSimAdjustControls and UpdateContext rebind to the observed device's
 * cellular channel.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.CPX.CustomParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using System;
using System.Collections.Generic;
using System.Linq;
using TimeType = GaltaLio.Models.TimeValue.TimeType;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class CellularNetworkViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
    {
        /// <summary>
        /// The three top-level groups the view binds through ServersGroup, ConnectionGroup and
        /// LinkControlGroup. InitializeGroups fills each one, and every other item is reached only
        /// as a nested entry in their Items.
        /// </summary>
        private GroupListItemModel _serversGroup;
        private GroupListItemModel _connectionServerGroup;
        private GroupListItemModel _linkControlServerGroup;
        private readonly HeaderListItemModel _primaryServerGroup;
        private readonly TextListItemModel _primaryAddress;
        private readonly TextNumericPortListItemModel _primaryPortNumber;
        private readonly HeaderListItemModel _primaryApnGroup;
        private readonly TextListItemModel _primaryApnName;
        private readonly TextListItemModel _primaryApnUserId;
        private readonly PasswordTextListItemModel _primaryApnUserPassword;
        private readonly TextListItemModel _primaryNetworkParameterDns1;
        private readonly TextListItemModel _primaryNetworkParameterDns2;

        /// <summary>
        /// Its Checked state is the on/off switch for the backup server. Its ChangeStateAction, set
        /// in AddActions, shows or hides every backup-related item and sets BackupServer.IsActive
        /// on _channel.
        /// </summary>
        private readonly CheckableListItemModel _backupServerGroup;
        private readonly TextListItemModel _backupAddress;
        private readonly TextNumericPortListItemModel _backupPortNumber;
        private readonly HeaderListItemModel _backupApnGroup;
        private readonly TextListItemModel _backupApnName;
        private readonly TextListItemModel _backupApnUserId;
        private readonly PasswordTextListItemModel _backupApnUserPassword;

        /// <summary>
        /// The time pickers offer a preset list plus a custom numeric selector in seconds.
        /// Initialize feeds them values passed through Converters.TenMilisecondsToSeconds, and
        /// UpdateContext writes them back through Converters.SecondsToTenMiliseconds.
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
        /// The watchdog checkbox is the parent of the inactivity-time and reset items.
        /// WatchdogAssistant maps all three to and from the CpxWatchdogSettingsParam of
        /// WatchdogType.Gprs.
        /// </summary>
        private readonly CheckableListItemModel _isGprsWatchdog;
        private readonly ComboBoxTimeItemModel _gprsReactAfterInactivityTime;
        private readonly CheckableListItemModel _resetDevice;

        /// <summary>
        /// Replaced in DualSimAdjustControls and UpdateContext by the cellular channel of the
        /// observed device, or by a new channel if the device has none. The instance created in the
        /// constructor only serves until then.
        /// </summary>
        private CellularNetworkChannel _channel;

        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        public GroupListItemModel ServersGroup
        {
            get => _serversGroup;
            set => SetProperty(ref _serversGroup, value);
        }
        public GroupListItemModel ConnectionGroup
        {
            get => _connectionServerGroup;
            set => SetProperty(ref _connectionServerGroup, value);
        }
        public GroupListItemModel LinkControlGroup
        {
            get => _linkControlServerGroup;
            set => SetProperty(ref _linkControlServerGroup, value);
        }

        /// <summary>
        /// Starts false. Search, Validate and UpdateContext do nothing until it is set to true;
        /// ClearChannelFromMap does not check it.
        /// </summary>
        public bool IsShown { get; set; } = false;

        /// <summary>
        /// Constant identity of this view model. ClearChannelFromMap compares it with the channel
        /// types listed in a clear message.
        /// </summary>
        public ChannelType ChannelType => ChannelType.CellularNetwork;

        public CellularNetworkViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _serversGroup = new GroupListItemModel
            {
                Text = Resource.Servers,
            };

            _connectionServerGroup = new GroupListItemModel
            {
                Text = Resource.Connection,
            };

            _linkControlServerGroup = new GroupListItemModel
            {
                Text = Resource.CommunicationStability,
            };

            _primaryServerGroup = new HeaderListItemModel
            {
                Text = Resource.PrimaryServer
            };
            _primaryAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };
            _primaryApnGroup = new HeaderListItemModel
            {
                Text = Resource.APNParameters
            };
            _primaryApnName = new TextListItemModel(31)
            {
                Text = Resource.APN,
                Hint = Resource.APNNameHint
            };
            _primaryApnUserId = new TextListItemModel(31)
            {
                Text = Resource.UserId,
                Hint = Resource.APNUserIdHint
            };
            _primaryNetworkParameterDns1 = new TextListItemModel(15)
            {
                Text = Resource.DNS1,
                Hint = Resource.DNS1Hint,
            };
            _primaryNetworkParameterDns2 = new TextListItemModel(15)
            {
                Text = Resource.DNS2,
                Hint = Resource.DNS2Hint,
            };

            _backupServerGroup = new CheckableListItemModel
            {
                Text = Resource.BackupServer
            };
            _backupAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };
            _backupApnGroup = new HeaderListItemModel
            {
                Text = Resource.APNParameters
            };
            _backupApnName = new TextListItemModel(31)
            {
                Text = Resource.APN,
                Hint = Resource.APNNameHint
            };
            _backupApnUserId = new TextListItemModel(31)
            {
                Text = Resource.UserId,
                Hint = Resource.APNUserIdHint
            };
            _testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = Resource.TestEventsPeriod,
                ComboBoxItems = TimeElementFactory.DualPathFrequencyOfSendingDeviceStatusReports.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel 
                { 
                    Text = Resource.TestEventsPeriod,
                    Min = 20, 
                    Max = 259200, 
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };

            _connectionPrimaryServerGroup = new HeaderListItemModel
            {
                Text = Resource.PrimaryServer
            };

            _primaryIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalCellularElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel 
                { 
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts ,
                    Min = 70,
                    Max = 1275, 
                    Sufix = Resource.UnitSecondSufix }, 
                CustomValueType = TimeType.SEC
            };
            // The backup toggle's action shows and hides this slider and the checkbox below, so
            // they appear only while a backup server is on. DualSimAdjustControls switches their
            // labels between the SIM and non-SIM texts.
            _primaryNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToBackupServer,
                Min = 1,
                Max = 100,
            };
            _primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel
            {
                Text = Resource.SIMAlwaysTryToConnectToPrimaryServerAtFirst
            };


            // Starts hidden, as does _backupDisconnectAfter. The other backup items start visible
            // and get their real state only when Initialize invokes the backup toggle's
            // ChangeStateAction.
            _connectionBackupServerGroup = new HeaderListItemModel
            {
                Text = Resource.BackupServer,
                IsVisible = false
            };
            _backupIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalCellularElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel 
                { 
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts, 
                    Min = 70, 
                    Max = 1275, 
                    Sufix = Resource.UnitSecondSufix 
                }, 
                CustomValueType = TimeType.SEC
            };
            _backupNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,
                Min = 1,
                Max = 100,
            };
            _backupDisconnectAfter = new ComboBoxTimeItemModel
            {
                Text = Resource.DisconnectAfter,
                ComboBoxItems = TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.DisconnectAfter,
                    Min = 15,
                    Max = 86400,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC,
                IsVisible = false
            };

            _isGprsWatchdog = new CheckableListItemModel
            {
                Text = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
            };
            // Unlike the other time pickers, it has no custom value selector and works in minutes.
            // Its value is set and read only through WatchdogAssistant.
            _gprsReactAfterInactivityTime = new ComboBoxTimeItemModel
            { 
                Text = Resource.AfterTime, 
                ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
                CustomValueType = TimeType.MIN,
            };
            _resetDevice = new CheckableListItemModel
            {
                Text = Resource.DeviceReset,
            };

            // _context must be assigned before InitializeGroups runs below. That method reads the
            // DualSim support flag of the current context to decide whether the backup APN group
            // joins the tree.
            _memoryMapService = memoryMapService;
            _context = context;

            Title = Resource.CellularNetwork;

            _primaryApnUserPassword = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _backupApnUserPassword = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _primaryPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint
            };
            _backupPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint
            };

            _channel = new CellularNetworkChannel();

            InitializeGroups();
            AddActions();

            // With MvxReference.Strong, the messenger holds the handlers strongly instead of
            // weakly. The returned tokens are kept in the inherited _subscriptionTokens list.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap, MvxReference.Strong));
        }

        /// <summary>
        /// Runs only while shown. It collects matches from the three top-level groups into one
        /// result group headed by Title. The group is appended to the message even when nothing
        /// matched.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (IsShown)
            {
                SearchedElementsGroup seg = new SearchedElementsGroup
                {
                    Header = Title
                };

                SearchAssistant.AddGroup(this, _serversGroup, seg, message.SearchText);
                SearchAssistant.AddGroup(this, _connectionServerGroup, seg, message.SearchText);
                SearchAssistant.AddGroup(this, _linkControlServerGroup, seg, message.SearchText);

                message.SearchElementsGroups.Add(seg);
            }
        }

        /// <summary>
        /// Checks the primary and backup address and port fields. Each failing field is recorded
        /// with a location path made of the cellular network title, " -&gt; " and the server name.
        /// The backup fields are checked whatever the state of the backup toggle.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                ValidatorAssistant.AddIfWrong(message, _primaryAddress, Resource.CellularNetwork + " -> " + Resource.PrimaryServer, this);
                ValidatorAssistant.AddIfWrong(message, _primaryPortNumber, Resource.CellularNetwork + " -> " + Resource.PrimaryServer, this);
                ValidatorAssistant.AddIfWrong(message, _backupAddress, Resource.CellularNetwork + " -> " + Resource.BackupServer, this);
                ValidatorAssistant.AddIfWrong(message, _backupPortNumber, Resource.CellularNetwork + " -> " + Resource.BackupServer, this);
            }
        }

        /// <summary>
        /// The address and port callbacks copy each new value straight into the current _channel.
        /// The channel therefore follows the text fields before UpdateContext writes anything to
        /// the config.
        /// </summary>
        private void AddActions()
        {
            // Backup APN visibility is changed only when the current context supports dual SIM.
            // The items are then shown only if both the toggle is on and the observed device
            // reports IsDualSim. Without that support the APN items are never added to the tree.
            _backupServerGroup.ChangeStateAction = () =>
            {
                var newState = _backupServerGroup.Checked;
                _channel.BackupServer.IsActive = newState;

                _primaryNumberOfConnectionAttempts.IsVisible = newState;
                _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = newState;

                _connectionBackupServerGroup.IsVisible = newState;
                _backupAddress.IsVisible = newState;
                _backupPortNumber.IsVisible = newState;

                if (_context.CurrentContext.Properties.Support.DualSim)
                {
                    ChangeBackupApnVisibility(newState && _context.ObservableDevice.IsDualSim);
                }

                _backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = newState;
                _backupNumberOfConnectionAttempts.IsVisible = newState;
                _backupDisconnectAfter.IsVisible = newState;
            };

            _primaryAddress.ChangeStateAction = () =>
            {
                _channel.PrimaryServer.Address = _primaryAddress.Value;
            };
            _primaryPortNumber.ChangeStateAction = () =>
            {
                _channel.PrimaryServer.Port = _primaryPortNumber.Value;
            };
            _backupAddress.ChangeStateAction = () =>
            {
                _channel.BackupServer.Address = _backupAddress.Value;
            };
            _backupPortNumber.ChangeStateAction = () =>
            {
                _channel.BackupServer.Port = _backupPortNumber.Value;
            };
        }

        private void ChangeBackupApnVisibility(bool isVisible)
        {
            _backupApnGroup.IsVisible = isVisible;
            _backupApnName.IsVisible = isVisible;
            _backupApnUserId.IsVisible = isVisible;
            _backupApnUserPassword.IsVisible = isVisible;
        }

        /// <summary>
        /// Builds this tree. Servers holds Primary server (address, port, and APN parameters with
        /// name, user id, password, DNS1 and DNS2) and Backup server (address, port, and APN
        /// parameters with dual-SIM support). Connection holds the test period plus the primary and
        /// backup connection headers. Communication stability holds the watchdog checkbox with its
        /// time and reset items.
        /// </summary>
        private void InitializeGroups()
        {
            _primaryApnGroup.Items = new List<ListItemModel>
            {
                _primaryApnName, _primaryApnUserId, 
                _primaryApnUserPassword, _primaryNetworkParameterDns1, 
                _primaryNetworkParameterDns2
            };

            _primaryServerGroup.Items = new List<ListItemModel>
            {
                _primaryAddress,_primaryPortNumber, 
                _primaryApnGroup
            };

            _backupApnGroup.Items = new List<ListItemModel>
            {
                _backupApnName, _backupApnUserId, _backupApnUserPassword
            };

            _backupServerGroup.Items = new List<ListItemModel>
            {
                _backupAddress,_backupPortNumber,
            };

            // The support flag is read once, at construction. The backup APN group enters the tree
            // only here, and InitializeApnData and UpdateContext check the same flag before
            // touching the backup APN parameters.
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _backupServerGroup.Items.Add(_backupApnGroup);
            }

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

            ServersGroup.Items = new List<ListItemModel>
            {
                _primaryServerGroup,
                _backupServerGroup
            };
            ConnectionGroup.Items = new List<ListItemModel>
            {
                _testEventsPeriod,
                _connectionPrimaryServerGroup,
                _connectionBackupServerGroup
            };
            _isGprsWatchdog.Items = new List<ListItemModel>
            {
                _gprsReactAfterInactivityTime, _resetDevice
            };
            LinkControlGroup.Items = new List<ListItemModel>
            {
                _isGprsWatchdog
            };
        }

        /// <summary>
        /// Loads every control from the current context's config. Order matters here. The backup
        /// toggle's Checked is set before its ChangeStateAction runs near the end, and
        /// DualSimAdjustControls runs after that action. Its APN visibility rule, based on the
        /// config's dual-SIM flag, is therefore the one left in effect.
        /// </summary>
        public void Initialize(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;
            _primaryAddress.Value = _memoryMapService
                .GetParam<CpxCellularNetworkPrimaryServerAddress>(config).Value;

            // The stored port text is normalised through long.TryParse. For example, "0080"
            // becomes "80", while text that does not parse as a whole number leaves the field
            // empty. The backup port below is handled the same way.
            _primaryPortNumber.Value = long.TryParse(_memoryMapService
                .GetParam<CpxCellularNetworkPrimaryServerPortNumber>(config).Value, out long portNumber) 
                ? portNumber.ToString() : string.Empty;

            _backupAddress.Value = _memoryMapService
                .GetParam<CpxGprsServerBackupAddress>(config).Value;

            _backupPortNumber.Value = long.TryParse(_memoryMapService
                .GetParam<CpxGprsServerBackupPortNumber>(config).Value, out long backupPortNumber)
                ? backupPortNumber.ToString() : string.Empty;

            // The backup toggle is not stored in the config. It is on exactly when the loaded
            // backup address differs from string.Empty.
            _backupServerGroup.Checked = _backupAddress.Value != string.Empty;

            var testEvents = Converters.TenMilisecondsToSeconds(_memoryMapService
                .GetParam<CpxGprsTestPeriod>(config).Value);

            _testEventsPeriod.LoadValueFrom(testEvents);

            var intervalBetweenAttempts = Converters.TenMilisecondsToSeconds(_memoryMapService
                .GetParam<CpxServerIntervalBetweenConnectionAttempts>(config).Value);
            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(intervalBetweenAttempts);

            _primaryNumberOfConnectionAttempts.Value = _memoryMapService
                .GetParam<CpxConectionAttemptsBeforeSwichingToServerBackup>(config).Value;

            CpxGlobalOptions cpxGlobalOptions = _memoryMapService
                .GetParam<CpxGlobalOptions>(config);

            // The checkbox is the inverse of the stored flag. IsNotConnectPrimaryServerFirstGprs
            // false shows as checked, and UpdateContext inverts it again when writing.
            _primaryAlwaysTryToConnectToPrimaryServer.Checked = !cpxGlobalOptions.IsNotConnectPrimaryServerFirstGprs;

            var backupInterval = Converters.TenMilisecondsToSeconds(_memoryMapService
                .GetParam<CpxServerBackupIntervalBetweenConnectionAttempts>(config).Value);

            // A stored zero is not loaded as a value. The picker selects the MIN_1_SEC_10 element
            // instead, and a later UpdateContext writes whatever the picker then holds.
            if (backupInterval == 0)
            {
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = TimeElement.MIN_1_SEC_10;
            }
            else
            {
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(backupInterval);
            }

            var number = _memoryMapService
                .GetParam<CpxConectionAttemptsBeforeSwichingToServerPrimary>(config).Value;
            // A stored zero is replaced by
            // CpxConectionAttemptsBeforeSwichingToServerPrimary.Default. Any other number, such as
            // 5, is shown as it is.
            _backupNumberOfConnectionAttempts.Value = number == 0 ? CpxConectionAttemptsBeforeSwichingToServerPrimary.Default : number;

            var value = Converters.TenMilisecondsToSeconds(_memoryMapService
                .GetParam<CpxDisconnectBackupServerAfterTime>(config).Value);

            // Zero selects the INACTIVE element rather than being loaded through LoadValueFrom.
            // Any nonzero seconds value goes through LoadValueFrom.
            if (value == 0)
            {
                _backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _backupDisconnectAfter.LoadValueFrom(value);
            }

            // Reads the Gprs watchdog settings. WatchdogAssistant then sets the checkbox, the
            // inactivity time and the reset option from them.
            var watchdogParams = _memoryMapService
                .GetParam<CpxWatchdogSettingsParam>(config,WatchdogType.Gprs);

            WatchdogAssistant.SetWatchdogControls<CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>
                (_isGprsWatchdog, _gprsReactAfterInactivityTime, _resetDevice, watchdogParams);

            // Invoked explicitly so the backup items' visibility and
            // _channel.BackupServer.IsActive follow the Checked value loaded above. IsActive lands
            // on the channel held at this moment, before DualSimAdjustControls rebinds _channel.
            _backupServerGroup.ChangeStateAction();

            CpxGlobalOptions cpxGlobalOptionsForSim = _memoryMapService.GetParam<CpxGlobalOptions>(config);
            // Labels and backup APN visibility follow the config's dual-SIM flag. This overrides
            // the APN visibility just set from the observed device in the toggle action.
            DualSimAdjustControls(cpxGlobalOptionsForSim.IsDualSimEnable);

            InitializeApnData(config);
        }

        /// <summary>
        /// Also called from ViewAppearing. Every appearance therefore reloads the APN and DNS
        /// fields from the current config, replacing values typed there that UpdateContext has not
        /// yet written. Backup APN values are read only with dual-SIM support.
        /// </summary>
        private void InitializeApnData(GaltaLio.Domain.MemoryMap.Config config)
        {
            _primaryApnName.Value = _memoryMapService
                .GetParam<CpxPrimaryNameApn>(config).Value;
            _primaryApnUserId.Value = _memoryMapService
                .GetParam<CpxPrimaryUseIdApn>(config).Value;
            _primaryApnUserPassword.Value = _memoryMapService
                .GetParam<CpxPrimaryUserPasswordApn>(config).Value;
            _primaryNetworkParameterDns1.Value = _memoryMapService
                .GetParam<CpxPrimaryCellularNetworkDns1>(config).Value;
            _primaryNetworkParameterDns2.Value = _memoryMapService
                .GetParam<CpxPrimaryCellularNetworkDns2>(config).Value;


            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _backupApnName.Value = _memoryMapService
                    .GetParam<CpxBackupNameApn>(config).Value;
                _backupApnUserId.Value = _memoryMapService
                    .GetParam<CpxBackupUseIdApn>(config).Value;
                _backupApnUserPassword.Value = _memoryMapService
                    .GetParam<CpxBackupUserPasswordApn>(config).Value;
            }
        }


        /// <summary>
        /// Relabels the server headers and connection texts for dual-SIM or single-SIM
        /// configurations, adjusts backup APN visibility when supported, and rebinds _channel.
        /// Callers pass the IsDualSimEnable flag of the config's CpxGlobalOptions.
        /// </summary>
        private void DualSimAdjustControls(bool isDualSim)
        {
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                ChangeBackupApnVisibility(isDualSim && _backupServerGroup.Checked);
            }

            // With isDualSim true, every header uses SIMServerTemplate, with SIM1 for primary and
            // SIM2 for backup in place of "{0}". In the else branch isDualSim is false, so the
            // ternaries yield string.Empty and the Primary and Backup templates show with "{0}"
            // removed.
            if (isDualSim)
            {
                _primaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM1 : string.Empty);
                _backupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM2 : string.Empty);

                _connectionPrimaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM1 : string.Empty);
                _connectionBackupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM2 : string.Empty);

                _primaryNumberOfConnectionAttempts.Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;
                _primaryAlwaysTryToConnectToPrimaryServer.Text = Resource.SIMAlwaysTryToConnectToPrimaryServerAtFirst;
            }
            else
            {
                _primaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isDualSim ? "(" + Resource.SIM1 + ")"
                    : string.Empty);
                _backupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isDualSim ? "(" + Resource.SIM2 + ")"
                    : string.Empty);

                _connectionPrimaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isDualSim ? "(" + Resource.SIM1 + ")"
                    : string.Empty);
                _connectionBackupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isDualSim ? "(" + Resource.SIM2 + ")"
                    : string.Empty);

                _primaryNumberOfConnectionAttempts.Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;
                _primaryAlwaysTryToConnectToPrimaryServer.Text = Resource.AlwaysTryToConnectToPrimaryServerAtFirst;
            }

            // SingleOrDefault throws InvalidOperationException if the observed device lists more
            // than one CellularNetwork channel. A matching channel of another class becomes null
            // through as, and a new CellularNetworkChannel is used in its place.
            _channel = _context
                .ObservableDevice
                .MonitoringChannels
                .SingleOrDefault(e => e.Type == ChannelType.CellularNetwork) as CellularNetworkChannel ?? new CellularNetworkChannel();
        }

        /// <summary>
        /// Each time the view appears, it reapplies the dual-SIM labels and APN visibility from the
        /// config, rebinds _channel and reloads the APN fields. The other controls keep their
        /// current values.
        /// </summary>
        public override void ViewAppearing()
        {
            var config = _context.CurrentContext.Config;

            CpxGlobalOptions cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
            DualSimAdjustControls(cpxGlobalOptions.IsDualSimEnable);
            InitializeApnData(config);
        }

        /// <summary>
        /// Writes the control values into device.Config and mirrors server values into _channel,
        /// but only while IsShown. With validates false, every field is written unchecked. With
        /// true, the primary address and port are written only if both validate, and the backup
        /// address and port each only if that field validates. A valid backup address is thus saved
        /// even with an invalid port.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown) return;

            // The channel comes from the context's observed device, while all parameters below go
            // to the config of the device argument.
            _channel = _context
                .ObservableDevice
                .MonitoringChannels
                .SingleOrDefault(e => e.Type == ChannelType.CellularNetwork) as CellularNetworkChannel ?? new CellularNetworkChannel();

            var config = device.Config;

            // When the observed device has no cellular channel, the primary address and port are
            // blanked in the config instead of taken from the fields. In that case the new channel
            // receives no primary values.
            if (_context.ObservableDevice.MonitoringChannels.Count(e=>e.Type== ChannelType.CellularNetwork) > 0)
            {
                if (!validates || ValidatorAssistant.AllFieldsValidates(_primaryAddress, _primaryPortNumber))
                {
                    _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerAddress>(config, _primaryAddress.Value);
                    _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerPortNumber>(config, _primaryPortNumber.Value.NormalizePort());

                    _channel.PrimaryServer.Address = _primaryAddress.Value;
                    _channel.PrimaryServer.Port = _primaryPortNumber.Value;
                }
            }
            else 
            {
                _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerAddress>(config, string.Empty);
                _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerPortNumber>(config, string.Empty);
            }

            // APN and DNS values are written whether or not any validation passed. Name and user
            // id use ObservableValue; the password and DNS fields use Value.
            _memoryMapService.SetParam<CpxPrimaryNameApn>(config, _primaryApnName.ObservableValue);
            _memoryMapService.SetParam<CpxPrimaryUseIdApn>(config, _primaryApnUserId.ObservableValue);
            _memoryMapService.SetParam<CpxPrimaryUserPasswordApn>(config, _primaryApnUserPassword.Value);
            _memoryMapService.SetParam<CpxPrimaryCellularNetworkDns1>(config, _primaryNetworkParameterDns1.Value);
            _memoryMapService.SetParam<CpxPrimaryCellularNetworkDns2>(config, _primaryNetworkParameterDns2.Value);


            // Set whatever the validation outcome, so the channel reflects the toggle even when
            // the backup address or port below is skipped.
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;

            if (!validates || ValidatorAssistant.FieldValidates(_backupAddress))
            {
                _memoryMapService.SetParam<CpxGprsServerBackupAddress>(config, _backupAddress.Value);
                _channel.BackupServer.Address = _backupAddress.Value;
            }
            if (!validates || ValidatorAssistant.FieldValidates(_backupPortNumber))
            {
                _memoryMapService.SetParam<CpxGprsServerBackupPortNumber>(config, _backupPortNumber.Value.NormalizePort());
                _channel.BackupServer.Port = _backupPortNumber.Value;
            }

            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _memoryMapService.SetParam<CpxBackupNameApn>(config, _backupApnName.ObservableValue);
                _memoryMapService.SetParam<CpxBackupUseIdApn>(config, _backupApnUserId.ObservableValue);
                _memoryMapService.SetParam<CpxBackupUserPasswordApn>(config, _backupApnUserPassword.Value);
            }

            // Each picker's seconds value is converted with SecondsToTenMiliseconds and cast to
            // uint. This mirrors the TenMilisecondsToSeconds conversion used when loading in
            // Initialize.
            var testEvents = _testEventsPeriod.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxGprsTestPeriod>(config,
                (uint)Converters.SecondsToTenMiliseconds(testEvents));


            var intervalBetweenSubsequentConnectionAttempts = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxServerIntervalBetweenConnectionAttempts>(config,
                (uint)Converters.SecondsToTenMiliseconds(intervalBetweenSubsequentConnectionAttempts));

            _memoryMapService.SetParam<CpxConectionAttemptsBeforeSwichingToServerBackup>(config,
                (uint)_primaryNumberOfConnectionAttempts.Value);

            // Read-modify-write. Only IsNotConnectPrimaryServerFirstGprs is changed on the object
            // returned by GetParam, so its other options are written back as they were read.
            CpxGlobalOptions cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);

            cpxGlobalOptions.IsNotConnectPrimaryServerFirstGprs = !_primaryAlwaysTryToConnectToPrimaryServer.Checked;

            _memoryMapService.SetParam(config, cpxGlobalOptions);

            var backupIntervalBetweenSubsequentConnectionAttempts = _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxServerBackupIntervalBetweenConnectionAttempts>(config,
                (uint)Converters.SecondsToTenMiliseconds(backupIntervalBetweenSubsequentConnectionAttempts));

            _memoryMapService.SetParam<CpxConectionAttemptsBeforeSwichingToServerPrimary>(config,
                (uint)_backupNumberOfConnectionAttempts.Value);

            var disconnectAfter = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxDisconnectBackupServerAfterTime>(config,
                (uint)Converters.SecondsToTenMiliseconds(disconnectAfter));

            // WatchdogAssistant rebuilds the Gprs watchdog settings from the checkbox, inactivity
            // time and reset items. SetParam then stores them in one call.
            var watchdogParams = WatchdogAssistant
                .GetWatchdogParams<CpxWatchdogSettingsParam, CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>
                (WatchdogType.Gprs, _isGprsWatchdog, _gprsReactAfterInactivityTime, _resetDevice);

            _memoryMapService.SetParam(config, watchdogParams);
            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// Acts only when the message lists this channel type. A null ChannelsToClear makes the ?.
        /// expression null, which does not equal true, so nothing happens. It runs whether or not
        /// IsShown is set.
        /// </summary>
        void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true)
            {
                ClearChannelFromMap(message.Device);
            }
        }

        /// <summary>
        /// Sets the cellular priority to 0 and empties the primary and backup address and port in
        /// the given device's config. APN, timing and watchdog parameters, the controls and
        /// _channel are left unchanged.
        /// </summary>
        void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<CpxCellularNetworkPriority>(device.Config, 0);

            _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxCellularNetworkPrimaryServerPortNumber>(device.Config, string.Empty);

            _memoryMapService.SetParam<CpxGprsServerBackupAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxGprsServerBackupPortNumber>(device.Config, string.Empty);
        }
    }
}
