/*
 * Presents the WiFi transmission settings of a device configuration as a tree of list-item rows,
 * and loads and saves them through the configuration's memory map. The constructor builds every
 * row, nests the rows into four top-level groups, and wires change actions. These actions toggle
 * visibility and copy server edits into the WiFi monitoring channel. It then subscribes to
 * messenger messages. A NewConfigurationMessage fills the rows from the current context's config,
 * and UpdateContext later writes them back to a device's config, optionally skipping fields that
 * fail validation. Search, Validate and UpdateContext return at once unless IsShown is true, and a
 * clear-channel message blanks the WiFi server entries in the map.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Factories;
using GaltaLio.Models;
using static GaltaLio.Models.TimeValue;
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
using Sys = System;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Implements IConnectionChannel through ChannelType and IContextUpdater through UpdateContext.
    /// The four group properties are what a view binds to, and the private row fields are the nodes
    /// placed inside them.
    /// </summary>
    public class WifiTransmitterViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
    {
        #region ElementsGroups

        private GroupListItemModel _networkParametersGroup;

        private GroupListItemModel _serversGroup;

        private GroupListItemModel _connectionGroup;

        private GroupListItemModel _communicationStabilityGroup;

        /// <summary>
        /// Bindable wrappers over the group fields. The constructor assigns the backing fields
        /// directly, and InitializeGroups only reads these getters to set Items, so no
        /// property-changed notification for the groups fires during construction.
        /// </summary>
        public GroupListItemModel NetworkParametersGroup
        {
            get => _networkParametersGroup;
            set => SetProperty(ref _networkParametersGroup, value, nameof(NetworkParametersGroup));
        }

        public GroupListItemModel ServersGroup
        {
            get => _serversGroup;
            set => SetProperty(ref _serversGroup, value, nameof(ServersGroup));
        }

        public GroupListItemModel ConnectionGroup
        {
            get => _connectionGroup;
            set => SetProperty(ref _connectionGroup, value, nameof(ConnectionGroup));
        }

        public GroupListItemModel CommunicationStabilityGroup
        {
            get => _communicationStabilityGroup;
            set => SetProperty(ref _communicationStabilityGroup, value, nameof(CommunicationStabilityGroup));
        }

        #endregion ElementsGroups

        #region Chartedn servers items

        /// <summary>
        /// Rows of the Servers group. The backup checkbox row owns the backup address and port as
        /// children, and its checked state drives every backup-related row's visibility through
        /// AddActions.
        /// </summary>
        private readonly HeaderListItemModel _primaryServerGroup;

        private readonly TextListItemModel _primaryServerAddress;

        private readonly TextNumericPortListItemModel _primaryServerPortNumber;

        private readonly CheckableListItemModel _backupServerGroup;

        private readonly TextListItemModel _backupServerAddress;

        private readonly TextNumericPortListItemModel _backupServerPortNumber;

        #endregion Chartedn servers items

        #region ObjectFromView

        /// <summary>
        /// Rows of the network, connection and stability groups. Initialize maps each row from one
        /// memory-map parameter, and UpdateContext maps it back.
        /// </summary>
        private readonly CheckableListItemModel _networkParameterUseWps;

        private readonly PasswordTextListItemModel _networkParameterWifiPassword;

        private readonly TextListItemModel _networkParameterWiFiNetworkName;

        private readonly ComboBoxListItemModel _networkParameterIP;

        private readonly TextNumericListItemModel _networkParameterAddress;

        private readonly TextListItemModel _networkParameterMask;

        private readonly TextListItemModel _networkParameterGate;

        private readonly ComboBoxTimeItemModel _testEventsPeriod;

        /// <summary>
        /// Header that groups the primary-server connection rows inside ConnectionGroup. Its backup
        /// counterpart below starts hidden.
        /// </summary>
        private readonly HeaderListItemModel _connectionPrimaryServerGroup;

        private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts;

        /// <summary>
        /// Slider limited to 1–100. It stays visible only while the backup server checkbox is
        /// checked, because the backup change action toggles it.
        /// </summary>
        private readonly SliderListItemModel _primaryNumberOfConnectionAttempts;

        private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer;

        private readonly HeaderListItemModel _connectionBackupServerGroup;

        private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts;

        private readonly SliderListItemModel _backupNumberOfConnectionAttempts;

        private readonly ComboBoxTimeItemModel _backupDisconnectAfter;

        // watchdog
        private readonly CheckableListItemModel _isWatchdog;

        /// <summary>
        /// Watchdog reset time in minutes. Unlike the other time pickers, it is built without a
        /// CustomValueSelector.
        /// </summary>
        private readonly ComboBoxTimeItemModel _resetAfterTime;

        /// <summary>
        /// UpdateContext turns this checkbox into the watchdog reset mode: checked sets
        /// IsDeviceReset, and unchecked sets IsSubmoduleReset.
        /// </summary>
        private readonly CheckableListItemModel _resetDevice;

        #endregion ObjectFromView

        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Supplies the config read by Initialize and the observable device whose WiFi monitoring
        /// channel is fetched into _channel.
        /// </summary>
        private readonly IDataContext _context;

        /// <summary>
        /// Replaced with the device's WiFi monitoring channel in ViewAppearing and UpdateContext.
        /// The change actions in AddActions write to whichever instance is current when they run.
        /// </summary>
        private WifiChannel _channel;

        /// <summary>
        /// Search, Validate and UpdateContext all return without doing anything while this is
        /// false.
        /// </summary>
        public bool IsShown { get; set; }

        /// <summary>
        /// Compared against ClearChannelFromMapMessage.ChannelsToClear to decide whether this model
        /// clears its map entries.
        /// </summary>
        public ChannelType ChannelType => ChannelType.Wifi;

        /// <summary>
        /// Every row must exist before InitializeGroups and AddActions run, because both
        /// dereference the row fields. Subscriptions come last, after the rows are nested and
        /// wired.
        /// </summary>
        public WifiTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _networkParametersGroup = new GroupListItemModel
            {
                Text = Resource.NetworkParameters
            };
            _serversGroup = new GroupListItemModel
            {
                Text = Resource.Servers,
            };
            _connectionGroup = new GroupListItemModel
            {
                Text = Resource.Connection,
            };
            _communicationStabilityGroup = new GroupListItemModel
            {
                Text = Resource.CommunicationStability,
            };

            _primaryServerGroup = new HeaderListItemModel
            {
                Text = Resource.PrimaryServer
            };
            // The primary address uses the basic-text validator. That validator is what Validate
            // and UpdateContext rely on through FieldValidates.
            _primaryServerAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };

            _backupServerGroup = new CheckableListItemModel
            {
                Text = Resource.BackupServer
            };
            // The backup address starts hidden. It becomes visible only when the backup checkbox's
            // change action runs with Checked true.
            _backupServerAddress = new TextListItemModel(31)
            {
                Text = Resource.Address,
                IsVisible = false,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.ServerAddressHint
            };
            var networkParameterUseWps = new CheckableListItemModel
            {
                Text = Resource.UseWps
            };
            _networkParameterUseWps = networkParameterUseWps;
            var networkParameterWiFiNetworkName = new TextListItemModel(31)
            {
                Text = Resource.NetworkName,
                IsVisible = true,
                Hint = Resource.NetworkNameHint
            };
            _networkParameterWiFiNetworkName = networkParameterWiFiNetworkName;
            // Offers Static and DHCP. The selected IpType drives the visibility of the address,
            // mask and gate rows and decides whether UpdateContext stores them or empty strings.
            var networkParameterIp = new ComboBoxListItemModel()
            {
                Text = Resource.Ip,
                ComboBoxItems = new List<Sys.Object>()
                {
                    IpType.Static, IpType.DHCP
                }
            };
            _networkParameterIP = networkParameterIp;
            // Among the address, mask and gate rows, only the address gets a validator, so only it
            // appears in Validate and is gated by validation in UpdateContext.
            var networkAddress = new TextNumericListItemModel(15)
            {
                Text = Resource.AddressIP,
                IsVisible = false,
                ValueRegexAction = Functions.IsValidBasicText,
                Hint = Resource.AddressIPHint
            };
            _networkParameterAddress = networkAddress;
            var networkMask = new TextListItemModel(15)
            {
                Text = Resource.Mask,
                IsVisible = false,
                Hint = Resource.MaskHint
            };
            _networkParameterMask = networkMask;
            var networkGate = new TextListItemModel(15)
            {
                Text = Resource.Gate,
                IsVisible = false,
                Hint = Resource.GateHint
            };
            _networkParameterGate = networkGate;
            // Preset test periods, or a custom value from 20 to 259200 in seconds. Initialize and
            // UpdateContext convert between that unit and the stored value.
            var testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = Resource.TestEventsPeriod,
                ComboBoxItems = TimeElementFactory.DualPathConnectivityTestPeriodBackupChannel.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.TestEventsPeriod,
                    Min = 20,
                    Max = 259200,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            _testEventsPeriod = testEventsPeriod;

            _connectionPrimaryServerGroup = new HeaderListItemModel
            {
                Text = Resource.PrimaryServer
            };
            // Primary retry interval: presets, or a custom value of 10–1275 seconds. The backup
            // interval below uses the same list and bounds but starts hidden.
            var primaryIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalWiFiElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                    Min = 10,
                    Max = 1275,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC
            };
            _primaryIntervalBetweenSubsequentConnectionAttempts = primaryIntervalBetweenSubsequentConnectionAttempts;

            _primaryNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer,
                Min = 1,
                Max = 100,
            };
            _primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel
            {
                Text = Resource.AlwaysTryToConnectToPrimaryServerAtFirst,
            };

            // Hidden until the backup checkbox is checked, together with the three backup
            // connection rows it contains.
            _connectionBackupServerGroup = new HeaderListItemModel
            {
                Text = Resource.BackupServer,
                IsVisible = false
            };

            var backupIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel
            {
                Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalWiFiElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
                    Min = 10,
                    Max = 1275,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC,
                IsVisible = false,
            };
            _backupIntervalBetweenSubsequentConnectionAttempts = backupIntervalBetweenSubsequentConnectionAttempts;

            _backupNumberOfConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,
                Min = 1,
                Max = 100,
                IsVisible = false
            };
            // Backup disconnect delay: presets, or a custom value of 70–86400 seconds. It starts
            // hidden like the other backup rows.
            var backupDisconnectAfter = new ComboBoxTimeItemModel
            {
                Text = Resource.DisconnectAfter,
                ComboBoxItems = TimeElementFactory.BackupServerDisconnectAfterWiFiTimeElements.Cast<object>().ToList(),
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.DisconnectAfter,
                    Min = 70,
                    Max = 86400,
                    Sufix = Resource.UnitSecondSufix
                },
                CustomValueType = TimeType.SEC,
                IsVisible = false,
            };
            _backupDisconnectAfter = backupDisconnectAfter;

            var isWatchdog = new CheckableListItemModel
            {
                Text = Resource.MonitorEventState__StateGeneral__WIFI_WATCHDOG,
            };
            _isWatchdog = isWatchdog;
            // Watchdog reset time. It takes its choices only from the watchdog element list, and
            // its custom value type is minutes, which UpdateContext converts with
            // MinutesToTenMiliseconds.
            var resetAfterTime = new ComboBoxTimeItemModel
            {
                Text = Resource.AfterTime,
                ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
                CustomValueType = TimeType.MIN,
            };
            _resetAfterTime = resetAfterTime;
            var resetDevice = new CheckableListItemModel
            {
                Text = Resource.DeviceReset,
            };
            _resetDevice = resetDevice;

            _memoryMapService = memoryMapService;
            _context = context;
            Title = Resource.Wifi;

            // Password row with peeking enabled and free text allowed. It takes the messenger
            // inherited from the base view model.
            var networkParameterWifiPassword = new PasswordTextListItemModel(63, _messenger)
            {
                Text = Resource.Password,
                IsVisible = true,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _networkParameterWifiPassword = networkParameterWifiPassword;

            // Both port rows validate with IsValidPort. UpdateContext parses their text as a long
            // before storing it, so validation keeps non-numeric text out of that parse.
            var primaryServerPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint
            };
            _primaryServerPortNumber = primaryServerPortNumber;
            var backupServerPortNumber = new TextNumericPortListItemModel(5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint,
                IsVisible = false
            };
            _backupServerPortNumber = backupServerPortNumber;

            // Placeholder channel. It gives the change actions a target if they fire before
            // ViewAppearing or UpdateContext fetch the device's channel.
            _channel = new WifiChannel();

            // Groups must be nested before actions are attached. The order matters for the later
            // Initialize call, which sets values and then invokes the backup action.
            InitializeGroups();
            AddActions();

            // The tokens are kept in _subscriptionTokens. The MvvmCross messenger holds
            // subscribers weakly by default, so a subscription lasts only while its token is
            // referenced.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
        }

        #region Search

        /// <summary>
        /// Adds one result group, headed by this model's Title, to the shared search message. Each
        /// shown channel model contributes its own group in the same way.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (!IsShown)
            {
                return;
            }

            var group = new SearchedElementsGroup
            {
                Header = Title
            };
            // SearchAssistant.AddGroup gets each of the four top-level groups in display order, so
            // results follow the on-screen layout.
            SearchAssistant.AddGroup(this, _networkParametersGroup, group, message.SearchText);
            SearchAssistant.AddGroup(this, _serversGroup, group, message.SearchText);
            SearchAssistant.AddGroup(this, _connectionGroup, group, message.SearchText);
            SearchAssistant.AddGroup(this, _communicationStabilityGroup, group, message.SearchText);
            message.SearchElementsGroups.Add(group);
        }

        #endregion Search

        public override void ViewAppearing()
        {
            // SingleOrDefault returns null when the device has no WiFi channel and throws
            // InvalidOperationException when it has more than one. The cast passes null through
            // unchanged.
            _channel = (WifiChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Wifi);
        }

        #region MessageReceivers

        /// <summary>
        /// Reports only the primary and backup server address and port and the network IP address.
        /// The mask, gate, network name and password are never checked here.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            if (!IsShown)
            {
                return;
            }

            // The parent text is a breadcrumb of resource strings joined by " -> ". It tells the
            // user which section each failing field belongs to.
            var parent = $"{Resource.Wifi} -> {Resource.PrimaryServer}";
            message.AddIfWrong(_primaryServerAddress, parent, this);
            message.AddIfWrong(_primaryServerPortNumber, parent, this);

            parent = $"{Resource.Wifi} -> {Resource.BackupServer}";
            message.AddIfWrong(_backupServerAddress, parent, this);
            message.AddIfWrong(_backupServerPortNumber, parent, this);

            parent = $"{Resource.Wifi} -> {Resource.NetworkParameters}";
            message.AddIfWrong(_networkParameterAddress, parent, this);
        }

        #endregion MessageReceivers

        #region Setup

        /// <summary>
        /// Builds the row tree. NetworkParameters holds WPS, name, password and the IP combo, which
        /// in turn holds address, mask and gate. Servers holds the primary header and the backup
        /// checkbox. Connection holds the test period and both connection headers.
        /// CommunicationStability holds the watchdog checkbox with its two children.
        /// </summary>
        private void InitializeGroups()
        {
            _primaryServerGroup.Items = new List<ListItemModel>
            {
                _primaryServerAddress,
                _primaryServerPortNumber
            };
            _backupServerGroup.Items = new List<ListItemModel>
            {
                _backupServerAddress,
                _backupServerPortNumber
            };
            _networkParameterIP.Items = new List<ListItemModel>
            {
                _networkParameterAddress,
                _networkParameterMask,
                _networkParameterGate
            };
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
                _backupDisconnectAfter,
            };
            NetworkParametersGroup.Items = new List<ListItemModel>
            {
                _networkParameterUseWps,
                _networkParameterWiFiNetworkName,
                _networkParameterWifiPassword,
                _networkParameterIP,
            };
            ServersGroup.Items = new List<ListItemModel>()
            {
                _primaryServerGroup,
                _backupServerGroup,
            };
            ConnectionGroup.Items = new List<ListItemModel>
            {
                _testEventsPeriod,
                _connectionPrimaryServerGroup,
                _connectionBackupServerGroup,
            };
            _isWatchdog.Items = new List<ListItemModel>
            {
                _resetAfterTime,
                _resetDevice
            };
            CommunicationStabilityGroup.Items = new List<ListItemModel>
            {
                _isWatchdog,
            };
        }

        /// <summary>
        /// Attaches the change callbacks. Some only toggle visibility, and the server address and
        /// port callbacks also copy the edited value into _channel at once, before UpdateContext
        /// runs.
        /// </summary>
        private void AddActions()
        {
            _networkParameterUseWps.ChangeStateAction = () =>
            {
                // WPS replaces manual network credentials, so checking it hides the network name
                // and password rows. Their values are still saved by UpdateContext.
                _networkParameterWiFiNetworkName.IsVisible = !_networkParameterUseWps.Checked;
                _networkParameterWifiPassword.IsVisible = !_networkParameterUseWps.Checked;
            };

            _networkParameterIP.ChangeStateAction = () => {
                // With DHCP selected, the static address, mask and gate rows are hidden.
                // UpdateContext then writes empty strings for all three.
                var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
                _networkParameterAddress.IsVisible = !isDhcp;
                _networkParameterMask.IsVisible = !isDhcp;
                _networkParameterGate.IsVisible = !isDhcp;
            };

            // Runs when the backup checkbox changes, and Initialize also calls it directly after
            // loading. It sets the channel's backup flag and shows or hides all backup rows. It
            // also toggles the primary attempts-before-switching and always-try-primary rows,
            // which are visible only while a backup exists.
            _backupServerGroup.ChangeStateAction = () =>
            {
                var active = _backupServerGroup.Checked;
                _channel.BackupServer.IsActive = active;
                _primaryNumberOfConnectionAttempts.IsVisible = active;
                _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = active;
                _backupServerAddress.IsVisible = active;
                _backupServerPortNumber.IsVisible = active;
                _connectionBackupServerGroup.IsVisible = active;
                _backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = active;
                _backupNumberOfConnectionAttempts.IsVisible = active;
                _backupDisconnectAfter.IsVisible = active;
            };

            // Each edit is copied into the current _channel. UpdateContext writes the same values
            // again after it re-fetches the channel.
            _primaryServerAddress.ChangeStateAction = () => { _channel.PrimaryServer.Address = _primaryServerAddress.Value; };
            _primaryServerPortNumber.ChangeStateAction =
                () => { _channel.PrimaryServer.Port = _primaryServerPortNumber.Value; };
            _backupServerAddress.ChangeStateAction = () => { _channel.BackupServer.Address = _backupServerAddress.Value; };
            _backupServerPortNumber.ChangeStateAction = () => { _channel.BackupServer.Port = _backupServerPortNumber.Value; };
        }

        #endregion Setup

        /// <summary>
        /// The message's contents are not read. Values always come from the current context's
        /// config, and each row is overwritten with its memory-map parameter.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;
            // The global options parameter carries two flags used here: the WPS enable bit and the
            // inverted connect-primary-first bit.
            var global = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            var nameWiFi = _memoryMapService.GetParam<TransmitterNetworkParameterWifiName>(config);
            _networkParameterWiFiNetworkName.Value = nameWiFi.Value;
            var passwordWiFi = _memoryMapService.GetParam<TransmitterNetworkParameterWifiPassword>(config);
            _networkParameterWifiPassword.Value = passwordWiFi.Value;
            _networkParameterUseWps.Checked = global.WiFiWpsEnable;
            var primaryAddress = _memoryMapService.GetParam<TransmitterWiFiNetworkPrimaryServerAddress>(config);
            _primaryServerAddress.Value = primaryAddress.Value;
            var primaryPort = _memoryMapService.GetParam<TransmitterWifiNetworkPrimaryServerPortNumber>(config);
            // Stored port text is normalised through long. For example, "08080" loads as "8080",
            // surrounding whitespace is dropped, and text that does not parse, such as "abc",
            // loads as an empty field.
            _primaryServerPortNumber.Value = long.TryParse(primaryPort.Value, out var pp) ? pp.ToString() : string.Empty;
            var backupAddress = _memoryMapService.GetParam<TransmitterWiFiNetworkBackupServerAddress>(config);
            // Trimmed so that an all-whitespace backup address counts as no backup server.
            var bkpAddress = backupAddress.Value.Trim();
            _backupServerAddress.Value = bkpAddress;
            var backupPort = _memoryMapService.GetParam<TransmitterWifiNetworkBackupServerPortNumber>(config);
            _backupServerPortNumber.Value = long.TryParse(backupPort.Value, out var bp) ? bp.ToString() : string.Empty;
            // The backup checkbox is not stored on its own. It is inferred from the loaded
            // address, checked exactly when the trimmed address is non-empty.
            _backupServerGroup.Checked = !string.IsNullOrEmpty(bkpAddress);
            var address = _memoryMapService.GetParam<TransmitterPrimaryNameApn>(config);
            _networkParameterAddress.Value = address.Value;
            var mask = _memoryMapService.GetParam<TransmitterPrimaryUserIdApn>(config);
            _networkParameterMask.Value = mask.Value;
            var gate = _memoryMapService.GetParam<TransmitterPrimaryUserPasswordApn>(config);
            _networkParameterGate.Value = gate.Value;
            // The IP mode is not a separate parameter. It is derived by IpUtils.GetIpType from the
            // stored address value, which UpdateContext sets empty when DHCP is chosen.
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(address.Value);
            // Stored times are converted to seconds before loading, matching the TimeType.SEC
            // custom value type of these pickers.
            var period = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterWiFiTestPeriod>(config).Value);
            _testEventsPeriod.LoadValueFrom(period);
            var primaryInterval = Converters.TenMilisecondsToSeconds(_memoryMapService
                                      .GetParam<TransmitterServerIntervalBetweenConnectionAttempts>(config).Value);
            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(primaryInterval);
            _primaryNumberOfConnectionAttempts.Value = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(config).Value;
            // The stored flag is negative, so it is inverted for the checkbox. A stored false
            // shows as checked.
            _primaryAlwaysTryToConnectToPrimaryServer.Checked = !global.IsNotConnectPrimaryServerFirstWifi;
            var backupInterval = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(config).Value);
            // A stored zero backup interval falls back to the 10-second preset. Any other value is
            // loaded explicitly as seconds.
            if (backupInterval == 0d)
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = TimeElement.SEC_10;
            else
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(TimeType.SEC, backupInterval);
            var backupNumber = _memoryMapService.GetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(config).Value;
            // A stored zero attempt count loads the parameter class's Default instead. Non-zero
            // counts are used as they are.
            _backupNumberOfConnectionAttempts.Value = backupNumber != 0
                ? backupNumber
                : TransmitterConectionAttemptsBeforeSwichingToServerPrimary.Default;
            var disconnectAfter = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterDisconnectBackupServerAfterTime>(config).Value);
            // A stored zero disconnect delay selects the 13 min 20 s preset. Other values go
            // through LoadValueFrom like the other time pickers.
            if (disconnectAfter == 0d)
                _backupDisconnectAfter.SelectedItem = TimeElement.MIN_13_SEC_20;
            else
                _backupDisconnectAfter.LoadValueFrom(disconnectAfter);
            // The watchdog parameter is read with WatchdogType.Wifi, so this screen reads and
            // writes only the WiFi slot of the watchdog settings.
            var watchdogParam = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(config, WatchdogType.Wifi);
            WatchdogAssistant.SetWatchdogControls(_isWatchdog, _resetAfterTime, _resetDevice, watchdogParam);
            // Invoked explicitly so the backup rows' visibility and the channel's backup flag
            // match the checkbox just set from the loaded address.
            _backupServerGroup.ChangeStateAction();
        }

        #region ContextUpdaters

        /// <summary>
        /// Writes the rows into device.Config. With validates true, each server field and the
        /// network address is stored only if it passes FieldValidates, so a failing field leaves
        /// its previous config and channel values in place. With validates false, every field is
        /// written.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown)
            {
                return;
            }
            // The WiFi channel is re-fetched from the context's observable device, not from the
            // device argument. It must resolve to a single channel, because its server entries are
            // written below.
            _channel = (WifiChannel)_context.ObservableDevice.MonitoringChannels
                       .SingleOrDefault(e => e.Type == ChannelType.Wifi);
            var config = device.Config;
            var global = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            // The config write and the channel update for the address happen together, so both
            // stay unchanged when validation fails.
            if (!validates || _primaryServerAddress.FieldValidates())
            {
                _memoryMapService.SetParam<TransmitterWiFiNetworkPrimaryServerAddress>(config, _primaryServerAddress
                                               .Value);
                _channel.PrimaryServer.Address = _primaryServerAddress.Value;
            }
            if (!validates || _primaryServerPortNumber.FieldValidates())
            {
                // An empty port is stored as "". Any other value is parsed and re-formatted, so
                // when validates is false, a non-numeric port reaches long.Parse and throws
                // FormatException.
                _memoryMapService.SetParam<TransmitterWifiNetworkPrimaryServerPortNumber>(config, string.IsNullOrEmpty(_primaryServerPortNumber.Value) 
                                               ? "" 
                                               : long.Parse(_primaryServerPortNumber.Value).ToString());
                _channel.PrimaryServer.Port = _primaryServerPortNumber.Value;
            }
            // The backup active flag is copied from the checkbox unconditionally, before the
            // backup fields are validated.
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;
            if (!validates || _backupServerAddress.FieldValidates())
            {
                _memoryMapService.SetParam<TransmitterWiFiNetworkBackupServerAddress>(config, _backupServerAddress
                                               .Value);
                _channel.BackupServer.Address = _backupServerAddress.Value;
            }
            if (!validates || _backupServerPortNumber.FieldValidates())
            {
                _memoryMapService.SetParam<TransmitterWifiNetworkBackupServerPortNumber>(config, string.IsNullOrEmpty(_backupServerPortNumber.Value) 
                                               ? "" 
                                               : long.Parse(_backupServerPortNumber.Value).ToString());
                _channel.BackupServer.Port = _backupServerPortNumber.Value;
            }
            // The IP mode is read once here. It decides whether the address, mask and gate are
            // stored or replaced by empty strings.
            var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
            if (!validates || _networkParameterAddress.FieldValidates())
            {
                _memoryMapService.SetParam<TransmitterPrimaryNameApn>(config, isDhcp 
                                               ? "" 
                                               : _networkParameterAddress.Value);
            }
            // Mask and gate are written whether or not validation passes. Under DHCP they are
            // cleared just as the address is.
            _memoryMapService.SetParam<TransmitterPrimaryUserIdApn>(config, isDhcp ? "" : _networkParameterMask.Value);
            _memoryMapService.SetParam<TransmitterPrimaryUserPasswordApn>(config, isDhcp ? "" : _networkParameterGate.Value);
            global.WiFiWpsEnable = _networkParameterUseWps.Checked;
            _memoryMapService.SetParam<TransmitterNetworkParameterWifiName>(config, _networkParameterWiFiNetworkName.Value);
            _memoryMapService.SetParam<TransmitterNetworkParameterWifiPassword>(config, _networkParameterWifiPassword.Value);
            // Each time picker's selection in seconds is converted back to the stored unit and
            // cast to uint. This reverses the conversion in Initialize.
            var period = _testEventsPeriod.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterWiFiTestPeriod>(config, (uint)Converters.SecondsToTenMiliseconds(period));
            var intervalPrimary = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerIntervalBetweenConnectionAttempts>(config, (uint)Converters.SecondsToTenMiliseconds(intervalPrimary));
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerBackup>(config, (uint)_primaryNumberOfConnectionAttempts.Value);
            // Inverted back to the negative stored flag. A checked box stores false.
            global.IsNotConnectPrimaryServerFirstWifi = !_primaryAlwaysTryToConnectToPrimaryServer.Checked;
            var intervalBackup = _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterServerBackupIntervalBetweenConnectionAttempts>(config, (uint)Converters.SecondsToTenMiliseconds(intervalBackup));
            _memoryMapService.SetParam<TransmitterConectionAttemptsBeforeSwichingToServerPrimary>(config, (uint)_backupNumberOfConnectionAttempts.Value);
            var disconnectAfter = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxWiFiBackupServerDisconnectAfterTime>(config, (uint)Converters.SecondsToTenMiliseconds(disconnectAfter));
            // The watchdog parameter is fetched again from the target config, so only the fields
            // set below change.
            var watchDog = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(config, WatchdogType.Wifi);
            var watchDogTimeout = _resetAfterTime.SelectedValueInCustomValueType.Value;
            // A disabled watchdog is stored as a zero timeout rather than through a separate flag.
            // When enabled, the timeout in minutes is converted to the stored unit.
            watchDog.Timeout.Value =
                _isWatchdog.Checked ? (uint)Converters.MinutesToTenMiliseconds(watchDogTimeout) : 0;
            // The two reset options are always written as opposites, so exactly one of submodule
            // reset and device reset is set.
            watchDog.Options.IsSubmoduleReset = !_resetDevice.CheckedObservable;
            watchDog.Options.IsDeviceReset = _resetDevice.CheckedObservable;
            // The watchdog is written before the global options, whose two flag changes made above
            // reach the config only through this final SetParam.
            _memoryMapService.SetParam(config, watchDog);
            _memoryMapService.SetParam(config, global);
            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// A null ChannelsToClear list is treated as not containing this channel, so nothing is
        /// cleared.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) ?? false)
                ClearChannelFromMap(message.Device);
        }

        /// <summary>
        /// Sets the WiFi network priority to 0 and empties both server addresses and ports. Network
        /// credentials, timing and watchdog settings in the map are left unchanged.
        /// </summary>
        private void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<TransmitterWifiNetworkPriority>(device.Config, 0);
            _memoryMapService.SetParam<TransmitterWiFiNetworkPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterWifiNetworkPrimaryServerPortNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterWiFiNetworkBackupServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<TransmitterWifiNetworkBackupServerPortNumber>(device.Config, string.Empty);
        }

        #endregion ContextUpdaters
    }
}
