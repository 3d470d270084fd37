/*
 * Edits the cellular-network transmitter settings of a device configuration: primary and backup
 * server addresses and ports, APN credentials, optional DNS entries, connection retry timing and
 * the GPRS watchdog. These are shown as three top-level groups of list items. The constructor
 * builds the item tree once, wires change actions and subscribes to messenger messages. Initialize
 * loads the items from the current context's memory map and UpdateContext writes them back into a
 * device map, each touching the DNS and backup APN entries only when the context reports support
 * for them. _channel mirrors the device's cellular monitoring channel, and dual-path state plus
 * the backup checkbox decide which backup items show and whether the backup server is active.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross.Plugin.Messenger;
using VALNOTEC.Config.Two.Core.Messages;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.DataContext;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using BrabeTia.MvvmApp.ViewModels;
using static GaltaLio.Models.TimeValue;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// View model for the cellular channel page; as an IContextUpdater it writes its edits back
    /// through UpdateContext, and as an IConnectionChannel it answers to ClearChannelFromMapMessage
    /// through its ChannelType.
    /// </summary>
    public class CellularNetworkTransmitterViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
    {
        #region Props

        //  Servers
        private GroupListItemModel _serversGroup;

        /// <summary>
        /// Top-level "Servers" group; InitializeGroups fills its Items and Search walks it, so
        /// items that are not placed under one of the three top-level groups are neither displayed
        /// nor found by search.
        /// </summary>
        public GroupListItemModel ServersGroup
        {
            get => _serversGroup;
            set => SetProperty(ref _serversGroup, value);
        }

        //  Connection
        private GroupListItemModel _connectionServerGroup;

        /// <summary>
        /// Top-level "Connection" group holding the test period and the primary and backup retry
        /// sub-groups.
        /// </summary>
        public GroupListItemModel ConnectionGroup
        {
            get => _connectionServerGroup;
            set
            {
                SetProperty(ref _connectionServerGroup, value);
            }
        }

        //  Link Control
        private GroupListItemModel _linkControlServerGroup;

        /// <summary>
        /// Top-level link-control group; its only child is the GPRS watchdog checkbox, which nests
        /// its own timing and reset items.
        /// </summary>
        public GroupListItemModel LinkControlGroup
        {
            get => _linkControlServerGroup;
            set
            {
                SetProperty(ref _linkControlServerGroup, value);
            }
        }

        // Servers
        private readonly HeaderListItemModel _primaryServerGroup;

        private readonly TextListItemModel _primaryAddress;
        private readonly TextNumericPortListItemModel _primaryPortNumber;
        private readonly HeaderListItemModel _primaryApnGroup;
        private readonly TextListItemModel _primaryApnName;
        private readonly TextListItemModel _primaryApnUserId;
        private readonly TextListItemModel _networkParameterDns1;
        private readonly TextListItemModel _networkParameterDns2;
        private readonly PasswordTextListItemModel _primaryApnUserPassword;
        /// <summary>
        /// A checkable header: its Checked state means a backup server is configured, and its
        /// children are the backup address, port and, on dual-SIM capable devices, the backup APN
        /// group.
        /// </summary>
        private readonly CheckableListItemModel _backupServerGroup;
        private readonly TextListItemModel _backupAddress;
        private readonly TextNumericPortListItemModel _backupPortNumber;

        // Connection
        private readonly ComboBoxTimeItemModel _testEventsPeriod;
        /// <summary>
        /// Sub-header inside the Connection group for the primary server's retry settings; its Text
        /// is rewritten in ViewAppearing depending on whether the device is dual-SIM.
        /// </summary>
        private readonly HeaderListItemModel _connectionPrimaryServerGroup;
        private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts;
        private readonly SliderListItemModel _primaryNumberOfConnectionAttempts;
        private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer;

        /// <summary>
        /// Sub-header for the backup server's retry settings; starts hidden and is shown only
        /// through SetBackupServerParamsVisibility.
        /// </summary>
        private readonly HeaderListItemModel _connectionBackupServerGroup;
        private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts;
        private readonly SliderListItemModel _backupNumberOfConnectionAttempts;
        private readonly ComboBoxTimeItemModel _backupDisconnectAfter;

        // Link Control
        private readonly CheckableListItemModel _isGprsWatchdog;
        private readonly ComboBoxTimeItemModel _gprsReactAfterInactivityTime;

        private readonly CheckableListItemModel _resetDevice;

        private readonly HeaderListItemModel _backupApnGroup;
        private readonly TextListItemModel _backupApnName;
        private readonly TextListItemModel _backupApnUserId;
        private readonly PasswordTextListItemModel _backupApnUserPassword;

        /// <summary>
        /// Monitoring channel that address and port edits are copied into; it is replaced in
        /// ViewAppearing and UpdateContext, so change actions always write into whichever instance
        /// was fetched last.
        /// </summary>
        private GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes.CellularNetworkChannel _channel;

        /// <summary>
        /// Last dual-path state received by DualPathChanged; while true the backup server items
        /// stay hidden and the backup server is marked inactive.
        /// </summary>
        private bool _isDualPath;

        /// <summary>
        /// Gates Search, Validate and UpdateContext; while false, this page contributes nothing to
        /// those and leaves the memory map untouched.
        /// </summary>
        public bool IsShown { get; set; }

        /// <summary>
        /// Identifies this page in ClearChannelFromMapMessage.ChannelsToClear and when looking up
        /// the device's monitoring channel.
        /// </summary>
        public ChannelType ChannelType => ChannelType.CellularNetwork;

        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;
        #endregion

        #region Constructors

        /// <summary>
        /// Construction order matters: _context must be assigned before InitializeGroups runs,
        /// because that method reads the context's support flags to decide which items are added.
        /// </summary>
        public CellularNetworkTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _serversGroup = new GroupListItemModel()
            {
                Text = Resource.Servers
            };
            _connectionServerGroup = new GroupListItemModel()
            {
                Text = Resource.Connection
            };
            _linkControlServerGroup = new GroupListItemModel()
            {
                Text = Resource.CommunicationStability
            };
            // Servers
            // Primary
            _primaryServerGroup = new HeaderListItemModel()
            {
                Text = Resource.PrimaryServer
            };
            // The server address accepts only text that passes Functions.IsValidBasicText;
            // Validate reports this field when it fails.
            _primaryAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };
            _primaryApnGroup = new HeaderListItemModel()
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
            // DNS items are created unconditionally but are placed in the tree, loaded and saved
            // only when the context reports DNS support.
            _networkParameterDns1 = new TextListItemModel(15)
            {
                Text = Resource.DNS1,
                Hint = Resource.DNS1Hint
            };
            _networkParameterDns2 = new TextListItemModel(15)
            {
                Text = Resource.DNS2,
                Hint = Resource.DNS2Hint
            };

            // Backup
            _backupServerGroup = new CheckableListItemModel()
            {
                Text = Resource.BackupServer
            };
            _backupAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };

            // Connection
            // Constant
            _testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = Resource.TestEventsPeriod,
                ComboBoxItems = TimeElementFactory.DualPathFrequencyOfSendingDeviceStatusReports.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.TestEventsPeriod,
                    Min = 20,
                    Max = 259200,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };

            // Primary
            _connectionPrimaryServerGroup = new HeaderListItemModel()
            {
                Text = Resource.PrimaryServer
            };
            // Custom retry interval is limited to 70 to 1275 seconds; the backup interval below
            // uses the same list and range.
            _primaryIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel()
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalCellularElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                    Min = 70,
                    Max = 1275,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            // Attempt count before switching to backup, 1 to 100; hidden unless a backup server is
            // active, since it only matters when there is a server to switch to.
            _primaryNumberOfConnectionAttempts = new SliderListItemModel()
            {
                Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToBackupServer,
                Min = 1,
                Max = 100
            };
            _primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel()
            {
                Text = Resource.SIMAlwaysTryToConnectToPrimaryServerAtFirst
            };
            // Backup
            _connectionBackupServerGroup = new HeaderListItemModel()
            {
                Text = Resource.BackupServer,
                IsVisible = false
            };
            _backupIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel()
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalCellularElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                    Min = 70,
                    Max = 1275,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            _backupNumberOfConnectionAttempts = new SliderListItemModel()
            {
                Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,
                Min = 1,
                Max = 100
            };
            // Custom disconnect time is 15 to 86400 seconds (24 hours); the INACTIVE list entry
            // stands for "no disconnect" and is tied to the always-try-primary checkbox by
            // AddActions.
            _backupDisconnectAfter = new ComboBoxTimeItemModel()
            {
                Text = Resource.DisconnectAfter,
                ComboBoxItems = TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel()
                {
                    Text = Resource.DisconnectAfter,
                    Min = 15,
                    Max = 86400,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC,
                IsVisible = false
            };

            // Link Control
            _isGprsWatchdog = new CheckableListItemModel()
            {
                Text = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG
            };
            // Watchdog delay is picked only from the predefined list in days; no custom value
            // selector is given here.
            _gprsReactAfterInactivityTime = new ComboBoxTimeItemModel()
            {
                Text = Resource.AfterTime,
                ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
                CustomValueType = TimeType.DAY
            };
            _resetDevice = new CheckableListItemModel()
            {
                Text = Resource.DeviceReset
            };
            _backupApnGroup = new HeaderListItemModel()
            {
                Text = Resource.APNParameters
            };
            // Backup APN items exist on every device but are added to the tree only when dual-SIM
            // is supported.
            _backupApnName = new TextListItemModel(31)
            {
                Text = Resource.APN
            };
            _backupApnUserId = new TextListItemModel(31)
            {
                Text = Resource.UserId
            };

            _memoryMapService = memoryMapService;
            _context = context;

            // Common
            Title = Resource.CellularNetwork;

            // Password and port items need the inherited _messenger, so they are created here
            // rather than alongside the other items.
            _primaryApnUserPassword = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };

            // Port entry limited to values accepted by Functions.IsValidPort; the same rule guards
            // the backup port.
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
            _backupApnUserPassword = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };

            // A placeholder channel so the change actions and SetBackupServerParamsVisibility have
            // an object to write into before ViewAppearing fetches the device's real channel.
            _channel = new CellularNetworkChannel();
            InitializeGroups();
            AddActions();

            // Strong references keep these handlers registered for as long as the tokens held in
            // _subscriptionTokens live, so the page reacts to configuration, validation, search,
            // clear and dual-path messages even when it is not on screen.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<DualPathChangedMessage>(DualPathChanged, MvxReference.Strong));
        }
        #endregion

        #region Search
        /// <summary>
        /// Adds one result group titled with the page title to the message whenever the page is
        /// shown, and fills it from all three top-level groups using the search text.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (IsShown)
            {
                var searchResultGroup = new SearchedElementsGroup()
                {
                    Header = Title
                };
                SearchAssistant.AddGroup(this, _serversGroup, searchResultGroup, message.SearchText);
                SearchAssistant.AddGroup(this, _connectionServerGroup, searchResultGroup, message.SearchText);
                SearchAssistant.AddGroup(this, _linkControlServerGroup, searchResultGroup, message.SearchText);
                message.SearchElementsGroups.Add(searchResultGroup);
            }
        }
        #endregion

        #region Helpers

        /// <summary>
        /// Shows or hides the backup APN header and its three fields together so they never get out
        /// of step.
        /// </summary>
        private void ChangeBackupApnVisibility(bool isVisible)
        {
            _backupApnGroup.IsVisible = isVisible;
            _backupApnName.IsVisible = isVisible;
            _backupApnUserId.IsVisible = isVisible;
            _backupApnUserPassword.IsVisible = isVisible;
        }

        #region Messages Handlers

        /// <summary>
        /// In both branches the backup checkbox is hidden exactly when dual path is selected.
        /// Without dual path the backup items follow the checkbox; with dual path they are hidden
        /// and the backup server is marked inactive. For example, dual path off with the checkbox
        /// checked gives visible backup items and IsActive true.
        /// </summary>
        protected void DualPathChanged(DualPathChangedMessage message)
        {
            _isDualPath = message.IsDualPathSelected;

            if (_isDualPath == false)
            {
                _backupServerGroup.IsVisible = !_isDualPath;
                SetBackupServerParamsVisibility(_backupServerGroup.Checked);
            }
            else
            {
                SetBackupServerParamsVisibility(_isDualPath == false);
                _backupServerGroup.IsVisible = !_isDualPath;
            }

            // Initialize sends this message with UpdateContext false, so loading a configuration
            // does not immediately write the values back into the map.
            if (message.UpdateContext)
            {
                UpdateContext(_context.CurrentContext);
            }
        }
        #endregion

        #region Validate
        /// <summary>
        /// Only server addresses and ports are checked; each failing field is reported under a
        /// "Cellular network -&gt; Primary/Backup server" path. The backup fields are checked here
        /// whatever the backup checkbox state.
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
        #endregion

        #region Actions
        /// <summary>
        /// Wires reactions to user edits. The two middle actions keep one rule: a disconnect-after
        /// time other than INACTIVE requires "always try primary first" to be checked. Unchecking
        /// that box resets the disconnect time to INACTIVE, and choosing a disconnect time checks
        /// the box.
        /// </summary>
        private void AddActions()
        {
            // Toggling the backup checkbox shows or hides the backup items and sets the backup
            // server's active flag on the channel.
            _backupServerGroup.ChangeStateAction = () =>
            {
                SetBackupServerParamsVisibility(_backupServerGroup.Checked);
            };
            _primaryAlwaysTryToConnectToPrimaryServer.ChangeStateAction = () =>
            {
                if (_primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable == false &&
                    !_backupDisconnectAfter.SelectedValueObservable.Equals(TimeElement.INACTIVE))
                {
                    _backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
                }
            };
            _backupDisconnectAfter.ChangeStateAction = () =>
            {
                if (!_backupDisconnectAfter.SelectedValueObservable.Equals(TimeElement.INACTIVE) &&
                    _primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable == false)
                {
                    _primaryAlwaysTryToConnectToPrimaryServer.CheckedObservable = true;
                }
            };
            // Address and port edits are copied into the channel at once, so the channel reflects
            // them before UpdateContext writes the memory map.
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

        #endregion

        #region Groups
        /// <summary>
        /// Builds the item tree once, at construction, from the support flags of the context
        /// current at that time. DNS fields join the primary APN group and the backup APN group
        /// joins the backup server only when supported; Initialize and UpdateContext check the same
        /// flags, so unsupported items are neither loaded nor saved.
        /// </summary>
        private void InitializeGroups()
        {
            _primaryApnGroup.Items = new List<ListItemModel> { _primaryApnName, _primaryApnUserId, _primaryApnUserPassword };
            _backupApnGroup.Items = new List<ListItemModel> { _backupApnName, _backupApnUserId, _backupApnUserPassword };
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _primaryApnGroup.Items.Add(_networkParameterDns1);
                _primaryApnGroup.Items.Add(_networkParameterDns2);
            }
            _primaryServerGroup.Items = new List<ListItemModel> { _primaryAddress, _primaryPortNumber, _primaryApnGroup };
            _backupServerGroup.Items = new List<ListItemModel> { _backupAddress, _backupPortNumber };
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _backupServerGroup.Items.Add(_backupApnGroup);
            }

            _connectionPrimaryServerGroup.Items = new List<ListItemModel> { _primaryIntervalBetweenSubsequentConnectionAttempts, _primaryNumberOfConnectionAttempts, _primaryAlwaysTryToConnectToPrimaryServer };
            _connectionBackupServerGroup.Items = new List<ListItemModel> { _backupIntervalBetweenSubsequentConnectionAttempts, _backupNumberOfConnectionAttempts, _backupDisconnectAfter };

            // The primary header and the backup checkbox are the two children of the Servers
            // group, in that order.
            ServersGroup.Items = new List<ListItemModel> { _primaryServerGroup, _backupServerGroup };
            ConnectionGroup.Items = new List<ListItemModel> { _testEventsPeriod, _connectionPrimaryServerGroup, _connectionBackupServerGroup };

            // The watchdog timing and reset items hang under the watchdog checkbox, which is the
            // link-control group's only child.
            _isGprsWatchdog.Items = new List<ListItemModel>
            {
                _gprsReactAfterInactivityTime,
                _resetDevice
            };
            LinkControlGroup.Items = new List<ListItemModel>
            {
                _isGprsWatchdog
            };
        }
        #endregion

        /// <summary>
        /// Reloads _channel from the observable device each time the view appears, then re-applies
        /// backup visibility. A channel that is missing from MonitoringChannels is replaced by a
        /// new placeholder channel.
        /// </summary>
        public override void ViewAppearing()
        {
            // Holds whether the observable device is dual-SIM; it selects between SIM-based and
            // primary/backup-based labels below.
            var isSimChanged = _context.ObservableDevice.IsDualSim;

            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                // The backup APN is shown only for a dual-SIM device whose backup checkbox is
                // checked.
                ChangeBackupApnVisibility(isSimChanged && _backupServerGroup.Checked);
            }

            if (isSimChanged)
            {
                // Inside this branch the flag is true, so each template's "{0}" is filled with the
                // SIM1 or SIM2 label and the attempt and always-try texts use their SIM wording.
                _primaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isSimChanged ? Resource.SIM1 : string.Empty);
                _backupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isSimChanged ? Resource.SIM2 : string.Empty);
                _connectionPrimaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isSimChanged ? Resource.SIM1 : string.Empty);
                _connectionBackupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isSimChanged ? Resource.SIM2 : string.Empty);
                _primaryNumberOfConnectionAttempts.Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = Resource.SIMNumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;
                _primaryAlwaysTryToConnectToPrimaryServer.Text = Resource.SIMAlwaysTryToConnectToPrimaryServerAtFirst;
            }
            else
            {
                // Inside this branch the flag is false, so "{0}" is replaced with an empty string,
                // e.g. the primary header shows PrimaryServerTemplate without any SIM suffix.
                _primaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isSimChanged ? "(" + Resource.SIM1 + ")" : string.Empty);
                _backupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isSimChanged ? "(" + Resource.SIM2 + ")" : string.Empty);
                _connectionPrimaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isSimChanged ? "(" + Resource.SIM1 + ")" : string.Empty);
                _connectionBackupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isSimChanged ? "(" + Resource.SIM2 + ")" : string.Empty);
                _primaryNumberOfConnectionAttempts.Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer;
                _backupNumberOfConnectionAttempts.Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer;
                _primaryAlwaysTryToConnectToPrimaryServer.Text = Resource.AlwaysTryToConnectToPrimaryServerAtFirst;
            }

            // SingleOrDefault throws if the device lists more than one cellular channel; the cast
            // assumes any channel of this type is a CellularNetworkChannel.
            _channel = (CellularNetworkChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.CellularNetwork) ?? new CellularNetworkChannel();
            // Re-applies backup visibility against the freshly fetched channel, so its IsActive
            // flag matches the checkbox and dual-path state.
            SetBackupServerParamsVisibility(_backupServerGroup.Checked && !_isDualPath);
        }

        /// <summary>
        /// Beyond visibility, this sets the channel's backup server active flag. It also shows or
        /// hides the primary attempt count and always-try-primary items, which only matter when a
        /// backup server is in use.
        /// </summary>
        private void SetBackupServerParamsVisibility(bool isBackupServer)
        {
            _channel.BackupServer.IsActive = isBackupServer;

            _backupAddress.IsVisible = isBackupServer;
            _backupPortNumber.IsVisible = isBackupServer;

            // On dual-SIM capable devices the backup APN follows the backup state, but only when
            // the observable device is actually dual-SIM.
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                ChangeBackupApnVisibility(isBackupServer && _context.ObservableDevice.IsDualSim);
            }

            _connectionBackupServerGroup.IsVisible = isBackupServer;
            _primaryNumberOfConnectionAttempts.IsVisible = isBackupServer;
            _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = isBackupServer;
            _backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = isBackupServer;
            _backupNumberOfConnectionAttempts.IsVisible = isBackupServer;
            _backupDisconnectAfter.IsVisible = isBackupServer;
        }

        /// <summary>
        /// Loads every item from the current context's configuration map, not from the message. It
        /// finishes by replaying the stored dual-path flag so visibility is consistent with the
        /// loaded values.
        /// </summary>
        public void Initialize(NewConfigurationMessage message)
        {
            var map = _context.CurrentContext.Config;
            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(map);

            //  Primary
            _primaryAddress.Value = _memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerAddress>(map).Value;
            // The stored port is parsed as a number and re-printed, so "0080" becomes "80"; an
            // empty or non-numeric stored value loads as an empty field.
            _primaryPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(map).Value, out var primaryPortNumber) ? primaryPortNumber.ToString() : string.Empty;
            _primaryApnName.Value = _memoryMapService.GetParam<TransmitterPrimaryNameApn>(map).Value;
            _primaryApnUserId.Value = _memoryMapService.GetParam<TransmitterPrimaryUserIdApn>(map).Value;
            _primaryApnUserPassword.Value = _memoryMapService.GetParam<TransmitterPrimaryUserPasswordApn>(map).Value;
            // DNS values are read only when supported, matching the items placed in the tree by
            // InitializeGroups.
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _networkParameterDns1.Value = _memoryMapService.GetParam<TransmitterCellularNetworkNetworkParametersDns1>(map).Value;
                _networkParameterDns2.Value = _memoryMapService.GetParam<TransmitterCellularNetworkNetworkParametersDns2>(map).Value;
            }
            //  Backup
            _backupAddress.Value = _memoryMapService.GetParam<TransmitterGprsServerBackupAddress>(map).Value;
            _backupPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterGprsServerBackupPortNumber>(map).Value, out var backupPortNumber) ? backupPortNumber.ToString() : string.Empty;
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _backupApnName.Value = _memoryMapService.GetParam<TransmitterBackupNameApn>(map).Value;
                _backupApnUserId.Value = _memoryMapService.GetParam<TransmitterBackupUseIdApn>(map).Value;
                _backupApnUserPassword.Value = _memoryMapService.GetParam<TransmitterBackupUserPasswordApn>(map).Value;
            }
            //  Connection
            //      Constant
            _backupServerGroup.Checked = _backupAddress.Value != string.Empty;
            // Stored times go through TenMilisecondsToSeconds here and UpdateContext writes them
            // through SecondsToTenMiliseconds, so the two conversions must stay inverse for values
            // to survive a load/save round trip.
            var testEventsPeriodInSeconds = _memoryMapService.GetParam<TransmitterGprsTestPeriod>(map).Value.TenMilisecondsToSeconds();
            _testEventsPeriod.LoadValueFrom(testEventsPeriodInSeconds);
            //      Primary
            var primaryIntervalBetweenSubsequentConnectionAttempts = _memoryMapService.GetParam<TransmitterServerIntervalBetweenConnectionAttempts>(map).Value.TenMilisecondsToSeconds();
            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(primaryIntervalBetweenSubsequentConnectionAttempts);
            _primaryNumberOfConnectionAttempts.Value = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(map).Value;
            var globalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(map);
            // The always-try-primary flag lives in the shared global options parameter rather than
            // in a parameter of its own.
            _primaryAlwaysTryToConnectToPrimaryServer.Checked = globalOptions.IsConnectPrimaryServerFirstGprs;
            //      Backup
            var backupIntervalBetweenSubsequentConnectionAttempts = _memoryMapService.GetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(map).Value.TenMilisecondsToSeconds();
            // A stored backup interval of zero is shown as the predefined MIN_1_SEC_10 entry
            // instead of being loaded as a custom zero.
            if (backupIntervalBetweenSubsequentConnectionAttempts == 0)
            {
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = TimeElement.MIN_1_SEC_10;
            }
            else
            {
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom((double)backupIntervalBetweenSubsequentConnectionAttempts);
            }
            var numberOfConnectionAttempts = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(map).Value;
            // A stored attempt count of zero falls back to the parameter's Default value.
            _backupNumberOfConnectionAttempts.Value = numberOfConnectionAttempts == 0 ? TransmitterConectionAttemptsBeforeSwichingToServerPrimary.Default : numberOfConnectionAttempts;
            var backupDisconnectAfter = _memoryMapService.GetParam<TransmitterDisconnectBackupServerAfterTime>(map).Value.TenMilisecondsToSeconds();
            // A stored disconnect time of zero is shown as INACTIVE; any other value goes through
            // the list or custom value.
            if (backupDisconnectAfter == 0)
            {
                _backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _backupDisconnectAfter.LoadValueFrom((double)backupDisconnectAfter);
            }
            //  Link Control
            var watchdogServer = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(map, WatchdogType.Gprs);
            VALNOTEC.Config.Two.Core.Utils.WatchdogAssistant.SetWatchdogControls(_isGprsWatchdog, _gprsReactAfterInactivityTime, _resetDevice, watchdogServer);
            // These items are marked wired-only according to the context's support flag and get
            // the tooltip warning that a wireless connection will not save them.
            var notSaved = new ListItemModel[]
            {
                _backupServerGroup,
                _primaryNumberOfConnectionAttempts,
                _primaryAlwaysTryToConnectToPrimaryServer,
                _backupNumberOfConnectionAttempts,
                _backupDisconnectAfter,
            };
            for (var i = 0; i < notSaved.Length; i++)
            {
                notSaved[i].IsWiredOnlySetting = _context.CurrentContext.Properties.Support.SettingsSavedByWiredConnectionOnly;
                notSaved[i].Tooltip = Resource.SettingWontBeSavedByWirelessConnection.FormatTemplateWith();
            }

            // Replays the dual-path flag from the global options with UpdateContext false, so
            // visibility and the backup active flag match the loaded map without writing anything
            // back.
            DualPathChanged(new DualPathChangedMessage(this)
            {
                IsDualPathSelected = transmitterGlobalOptions.IsDualPath,
                UpdateContext = false
            });
        }

        /// <summary>
        /// Writes the items into the given device's map while taking the channel from the
        /// observable device. When validates is true, invalid address or port fields are skipped
        /// and their stored values kept; APN, timing and watchdog values are written in every case.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            // A page that is not shown leaves both the map and _channel untouched.
            if (!IsShown)
            {
                return;
            }
            _channel = (CellularNetworkChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.CellularNetwork) ?? new CellularNetworkChannel();
            var map = device.Config;
            //  Primary
            if (_context.ObservableDevice.MonitoringChannels.Count(e => e.Type == ChannelType.CellularNetwork) > 0)
            {
                // Both primary fields must validate together; if either fails, neither is written
                // and the channel keeps its previous address and port.
                if ((!validates || ValidatorAssistant.AllFieldsValidates(new ListItemModel[]
                    {
                    _primaryAddress,
                    _primaryPortNumber
                        })))
                {
                    _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(map, _primaryAddress.Value);
                    // An empty port is written as an empty string and digits without leading zeros;
                    // with validation off, a port that is not a number is written as entered.
                    _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(map, _primaryPortNumber.Value.NormalizePort());
                    _channel.PrimaryServer.Address = _primaryAddress.Value;
                    _channel.PrimaryServer.Port = _primaryPortNumber.Value;
                }
            }
            else
            {
                // Without a cellular channel the primary server is blanked, matching
                // ClearChannelFromMap, while the APN values below are still written.
                _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(map, string.Empty);
                _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(map, string.Empty);
            }
            // APN credentials are written whether or not the channel exists or the server fields
            // validated.
            _memoryMapService.SetParam<TransmitterPrimaryNameApn>(map, _primaryApnName.Value);
            _memoryMapService.SetParam<TransmitterPrimaryUserIdApn>(map, _primaryApnUserId.Value);
            _memoryMapService.SetParam<TransmitterPrimaryUserPasswordApn>(map, _primaryApnUserPassword.Value);
            if (_context.CurrentContext.Properties.Support.DNS)
            {
                _memoryMapService.SetParam<TransmitterCellularNetworkNetworkParametersDns1>(map, _networkParameterDns1.Value);
                _memoryMapService.SetParam<TransmitterCellularNetworkNetworkParametersDns2>(map, _networkParameterDns2.Value);
            }

            //  Backup
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;
            // Backup address and port are validated and written independently, so a valid address
            // is saved even when the port is rejected.
            if ((!validates || ValidatorAssistant.FieldValidates(_backupAddress)))
            {
                _memoryMapService.SetParam<TransmitterGprsServerBackupAddress>(map, _backupAddress.Value);
                _channel.BackupServer.Address = _backupAddress.Value;
            }
            if ((!validates || ValidatorAssistant.FieldValidates(_backupPortNumber)))
            {
                _memoryMapService.SetParam<TransmitterGprsServerBackupPortNumber>(map,
                    _backupPortNumber.Value.NormalizePort());
                _channel.BackupServer.Port = _backupPortNumber.Value;
            }
            // Backup APN values are written only on dual-SIM capable devices, matching the items
            // added in InitializeGroups.
            if (_context.CurrentContext.Properties.Support.DualSim)
            {
                _memoryMapService.SetParam<TransmitterBackupNameApn>(map, _backupApnName.Value);
                _memoryMapService.SetParam<TransmitterBackupUseIdApn>(map, _backupApnUserId.Value);
                _memoryMapService.SetParam<TransmitterBackupUserPasswordApn>(map, _backupApnUserPassword.Value);
            }

            //  Connection
            //      Constant
            var testEventsPeriod = _testEventsPeriod.SelectedValueInCustomValueType.Value;
            // The selected period is taken in seconds (the custom value type) and converted back
            // to the map's stored unit, the inverse of the conversion in Initialize.
            _memoryMapService.SetParam<TransmitterGprsTestPeriod>(map, (uint)testEventsPeriod.SecondsToTenMiliseconds());
            //      Primary
            var primaryIntervalBetweenSubsequentConnectionAttempts = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerIntervalBetweenConnectionAttempts>(map, (uint)primaryIntervalBetweenSubsequentConnectionAttempts.SecondsToTenMiliseconds());
            // The attempt counts come from sliders limited to 1 to 100, so the uint cast receives
            // a value in that range.
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(map, (uint)_primaryNumberOfConnectionAttempts.Value);
            // Read-modify-write of the global options: only the always-try-primary flag is
            // changed, so the other flags in this parameter, such as dual path, are preserved.
            var globalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(map);
            globalOptions.IsConnectPrimaryServerFirstGprs = _primaryAlwaysTryToConnectToPrimaryServer.Checked;
            _memoryMapService.SetParam(map, globalOptions);
            //      Backup
            var backupIntervalBetweenSubsequentConnectionAttempts = _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(map, (uint)backupIntervalBetweenSubsequentConnectionAttempts.SecondsToTenMiliseconds());
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(map, (uint)_backupNumberOfConnectionAttempts.Value);
            var backupDisconnectAfter = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
            // The INACTIVE selection is written through the same conversion as any other choice,
            // and Initialize maps a stored zero back to INACTIVE.
            _memoryMapService.SetParam<TransmitterDisconnectBackupServerAfterTime>(map, (uint)backupDisconnectAfter.SecondsToTenMiliseconds());
            //  Link Control
            var watchdogServerOptions = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(map, (int)WatchdogType.Gprs);
            var watchdogSettingsServerParam = WatchdogAssistant.SetWatchdogParams<TransmitterWatchdogSettingsParam, TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>(WatchdogType.Gprs,
                watchdogServerOptions, _isGprsWatchdog, _gprsReactAfterInactivityTime, _resetDevice);
            // Stores the combined watchdog settings for the GPRS watchdog built in the previous
            // step.
            _memoryMapService.SetParam(map, watchdogSettingsServerParam);
            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// Acts only when the message lists this channel type; a null list makes the comparison
        /// false and nothing is cleared.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true)
            {
                ClearChannelFromMap(message.Device);
            }
        }

        /// <summary>
        /// Zeroes the channel priority and blanks both servers' addresses and ports in the device
        /// map; APN, DNS, timing and watchdog values are left unchanged.
        /// </summary>
        private void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<TransmitterCellularNetworkPriority>(device.Config, 0);
            _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterCellularNetworkPrimaryServerPortNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterGprsServerBackupAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterGprsServerBackupPortNumber>(device.Config, string.Empty);
        }
        #endregion
    }
}
