/*
 * Presents the Ethernet channel settings as a tree of list items and keeps them in step with the
 * device configuration memory map and with the observable Ethernet monitoring channel. The
 * constructor builds the item tree, wires the change actions and subscribes to messenger messages.
 * A NewConfigurationMessage loads every control from the current config, and UpdateContext writes
 * the controls back into a device config. Validation, search and UpdateContext do nothing unless
 * IsShown is set. A ClearChannelFromMapMessage that names the Ethernet channel blanks the Ethernet
 * priority and server entries of the given device. Server address and port edits are also copied
 * straight into the channel object held in _channel, which ViewAppearing and UpdateContext re-read
 * from the context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.CPX.CustomParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Factories;
using GaltaLio.Models;
using static GaltaLio.Models.TimeValue;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.DataContext;
using MvvmCross.Plugin.Messenger;
using Resources = GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Acts as the Ethernet channel page and, through IContextUpdater, as one of the writers that
    /// push edited values into a device configuration.
    /// </summary>
    public class EthernetViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
    {
        #region Privates Fields

        /// <summary>
        /// The four top-level groups are not readonly and have SetProperty setters, so a bound view
        /// is notified if one is replaced; InitializeGroups fills their Items.
        /// </summary>
        private GroupListItemModel _networkParametersGroup = new GroupListItemModel { Text = Resources.Resource.NetworkParameters };
        private GroupListItemModel _serversGroup = new GroupListItemModel { Text = Resources.Resource.Servers };
        private GroupListItemModel _connectionGroup = new GroupListItemModel { Text = Resources.Resource.Connection };
        private GroupListItemModel _communicationStabilityGroup = new GroupListItemModel { Text = Resources.Resource.CommunicationStability };

        private readonly HeaderListItemModel _primaryServerGroup = new HeaderListItemModel { Text = Resources.Resource.PrimaryServer };
        /// <summary>
        /// Among the address-like fields, only the server addresses and the IP address get
        /// IsValidBasicText as a regex action; mask, gate and DNS fields have none.
        /// </summary>
        private readonly TextListItemModel _primaryServerAddress = new TextListItemModel(31) { Text = Resources.Resource.Address, ValueRegexAction = Functions.IsValidBasicText, Hint = Resources.Resource.ServerAddressHint };
        /// <summary>
        /// Both port fields are created in the constructor rather than here, because they take
        /// _messenger, an instance member, and C# field initializers cannot reference instance
        /// members.
        /// </summary>
        private readonly TextNumericPortListItemModel _primaryServerPortNumber;

        /// <summary>
        /// The Checked state of this header decides whether a backup server exists: Initialize
        /// derives it from the stored backup address, and its ChangeStateAction shows or hides
        /// every backup-related control.
        /// </summary>
        private readonly CheckableListItemModel _backupServerGroup = new CheckableListItemModel { Text = Resources.Resource.BackupServer };
        private readonly TextListItemModel _backupServerAddress = new TextListItemModel(31) { Text = Resources.Resource.Address, IsVisible = false, ValueRegexAction = Functions.IsValidBasicText, Hint = Resources.Resource.ServerAddressHint };
        private readonly TextNumericPortListItemModel _backupServerPortNumber;

        /// <summary>
        /// The combo box holds boxed IpType values; AddActions and UpdateContext unbox SelectedItem
        /// straight to IpType, so only IpType values may be placed in ComboBoxItems.
        /// </summary>
        private readonly ComboBoxListItemModel _networkParameterIP = new ComboBoxListItemModel { Text = Resources.Resource.Ip, ComboBoxItems = new List<object> { IpType.DHCP, IpType.Static } };
        /// <summary>
        /// The static-address fields start hidden and are shown by the IP combo box action once the
        /// selection is not DHCP.
        /// </summary>
        private readonly TextListItemModel _networkParameterAddress = new TextListItemModel(15) { Text = Resources.Resource.AddressIP, IsVisible = false, ValueRegexAction = Functions.IsValidBasicText, Hint = Resources.Resource.AddressIPHint };
        private readonly TextListItemModel _networkParameterMask = new TextListItemModel(15) { Text = Resources.Resource.Mask, IsVisible = false, Hint = Resources.Resource.MaskHint };
        private readonly TextListItemModel _networkParameterGate = new TextListItemModel(15) { Text = Resources.Resource.Gate, IsVisible = false, Hint = Resources.Resource.GateHint };
        private readonly TextListItemModel _networkParameterDns1 = new TextListItemModel(15) { Text = Resources.Resource.DNS1, IsVisible = false, Hint = Resources.Resource.DNS1Hint };
        private readonly TextListItemModel _networkParameterDns2 = new TextListItemModel(15) { Text = Resources.Resource.DNS2, IsVisible = false, Hint = Resources.Resource.DNS2Hint };

        /// <summary>
        /// A custom test period may range from 20 to 259200 seconds, i.e. up to 72 hours; the
        /// chosen value is read back in seconds because CustomValueType is SEC.
        /// </summary>
        private readonly ComboBoxTimeItemModel _testEventsPeriod = new ComboBoxTimeItemModel { Text = Resources.Resource.TestEventsPeriod, ComboBoxItems = TimeElementFactory.DualPathConnectivityTestPeriodBackupChannel.Cast<object>().ToList(), CustomValueSelector = new NumericListItemModel { Text = Resources.Resource.TestEventsPeriod, Min = 20, Max = 259200, Sufix = Resources.Resource.UnitSecondSufix }, CustomValueType = TimeType.SEC };

        private readonly HeaderListItemModel _connectionPrimaryServerGroup = new HeaderListItemModel { Text = Resources.Resource.PrimaryServer };
        /// <summary>
        /// A custom retry interval may range from 70 to 1275 seconds; the backup interval below
        /// uses the same list and limits.
        /// </summary>
        private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel { Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts, ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>().ToList(), CustomValueSelector = new NumericListItemModel { Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts, Min = 70, Max = 1275, Sufix = Resources.Resource.UnitSecondSufix }, CustomValueType = TimeType.SEC };
        /// <summary>
        /// The slider limits the attempt count to 1 through 100; UpdateContext casts the value to
        /// uint before storing it.
        /// </summary>
        private readonly SliderListItemModel _primaryNumberOfConnectionAttempts = new SliderListItemModel { Text = Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer, Min = 1, Max = 100 };
        private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel { Text = Resources.Resource.AlwaysTryToConnectToPrimaryServerAtFirst };

        /// <summary>
        /// The whole backup connection section starts hidden and follows the backup server
        /// checkbox.
        /// </summary>
        private readonly HeaderListItemModel _connectionBackupServerGroup = new HeaderListItemModel { Text = Resources.Resource.BackupServer, IsVisible = false };
        private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel { Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts, ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>().ToList(), IsVisible = false, CustomValueSelector = new NumericListItemModel { Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts, Min = 70, Max = 1275, Sufix = Resources.Resource.UnitSecondSufix }, CustomValueType = TimeType.SEC };
        private readonly SliderListItemModel _backupNumberOfConnectionAttempts = new SliderListItemModel { Text = Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer, Min = 1, Max = 100, IsVisible = false };
        /// <summary>
        /// A custom disconnect time may range from 15 to 86400 seconds, i.e. up to 24 hours.
        /// </summary>
        private readonly ComboBoxTimeItemModel _backupDisconnectAfter = new ComboBoxTimeItemModel { Text = Resources.Resource.DisconnectAfter, ComboBoxItems = TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(), IsVisible = false, CustomValueSelector = new NumericListItemModel { Text = Resources.Resource.DisconnectAfter, Min = 15, Max = 86400, Sufix = Resources.Resource.UnitSecondSufix }, CustomValueType = TimeType.SEC };

        private readonly CheckableListItemModel _isWatchdog = new CheckableListItemModel { Text = Resources.Resource.MonitorEventState__StateGeneral__ETH_WATCHDOG };
        /// <summary>
        /// Unlike the other time pickers, this one has no custom value selector and its custom
        /// value type is minutes.
        /// </summary>
        private readonly ComboBoxTimeItemModel _ethernetReactAfterInactivityTime = new ComboBoxTimeItemModel { Text = Resources.Resource.AfterTime, ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(), CustomValueType = TimeType.MIN };
        private readonly CheckableListItemModel _resetDevice = new CheckableListItemModel { Text = Resources.Resource.DeviceReset };

        /// <summary>
        /// Starts as a fresh EthernetChannel so the change actions have a target before
        /// ViewAppearing or UpdateContext replaces it with the device's channel.
        /// </summary>
        private EthernetChannel _channel;

        private readonly IMemoryMapService _memoryMapService;

        private readonly IDataContext _context;

        #endregion

        #region Properties

        public GroupListItemModel NetworkParametersGroup { get => _networkParametersGroup; set => SetProperty(ref _networkParametersGroup, value); }

        public GroupListItemModel ServersGroup { get => _serversGroup; set => SetProperty(ref _serversGroup, value); }

        public GroupListItemModel ConnectionGroup { get => _connectionGroup; set => SetProperty(ref _connectionGroup, value); }

        public GroupListItemModel CommunicationStabilityGroup { get => _communicationStabilityGroup; set => SetProperty(ref _communicationStabilityGroup, value); }

        /// <summary>
        /// Set from outside; Search, Validate and UpdateContext return without effect while it is
        /// false.
        /// </summary>
        public bool IsShown { get; set; }

        /// <summary>
        /// Used by ClearChannelFromMap to decide whether a clear request concerns this page.
        /// </summary>
        public ChannelType ChannelType => ChannelType.Ethernet;

        #endregion Properties

        public EthernetViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;

            _context = context;

            Title = Resources.Resource.Ethernet;

            _primaryServerPortNumber = new TextNumericPortListItemModel(5, _messenger) { Text = Resources.Resource.Port, ValueRegexAction = Functions.IsValidPort, Hint = Resources.Resource.PortNumberHint };
            _backupServerPortNumber = new TextNumericPortListItemModel(5, _messenger) { Text = Resources.Resource.Port, ValueRegexAction = Functions.IsValidPort, Hint = Resources.Resource.PortNumberHint, IsVisible = false };

            // Placeholder channel; the server change actions write into whatever object _channel
            // holds at the moment they run.
            _channel = new EthernetChannel();

            // The item tree and its actions are set up before any subscription is made, so an
            // early NewConfigurationMessage finds complete controls.
            InitializeGroups();

            AddActions();

            // Strong references keep the messenger from dropping these handlers while the tokens
            // are held in _subscriptionTokens; disposing a token ends its subscription.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));

            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap, MvxReference.Strong));
        }

        /// <summary>
        /// Collects matching items from all four top-level groups into one result group headed by
        /// the page title and appends it to the message, so each shown channel contributes its own
        /// group.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (IsShown)
            {
                var group = new SearchedElementsGroup { Header = Title };

                SearchAssistant.AddGroup(this, _serversGroup, group, message.SearchText);
                SearchAssistant.AddGroup(this, _connectionGroup, group, message.SearchText);
                SearchAssistant.AddGroup(this, _communicationStabilityGroup, group, message.SearchText);
                SearchAssistant.AddGroup(this, _networkParametersGroup, group, message.SearchText);

                message.SearchElementsGroups.Add(group);
            }
        }

        public override void ViewAppearing()
        {
            // SingleOrDefault gives null when the device has no Ethernet channel and throws when
            // it has more than one, so exactly one Ethernet entry is expected here.
            _channel = (EthernetChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);

            var config = _context.CurrentContext.Config;

            // Re-reads only address, mask and gate from the current config; DNS fields and all
            // other controls keep the values Initialize loaded.
            var address = _memoryMapService.GetParam<CpxEthernetNetworkParametersAddress>(config).Value;
            _networkParameterAddress.Value =address;
            _networkParameterMask.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersMask>(config).Value;
            _networkParameterGate.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersGate>(config).Value;

            // The IP type is inferred from the stored address, so the selection matches what was
            // last written to the config.
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(address);
        }

        /// <summary>
        /// Reports only the two server addresses, the two server ports and the static IP address;
        /// each entry is labelled with a path such as Ethernet -&gt; Primary server so the user can
        /// locate it.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                message.AddIfWrong(_primaryServerAddress, Resources.Resource.Ethernet + " -> " + Resources.Resource.PrimaryServer, this);
                message.AddIfWrong(_primaryServerPortNumber, Resources.Resource.Ethernet + " -> " + Resources.Resource.PrimaryServer, this);

                message.AddIfWrong(_backupServerAddress, Resources.Resource.Ethernet + " -> " + Resources.Resource.BackupServer, this);
                message.AddIfWrong(_backupServerPortNumber, Resources.Resource.Ethernet + " -> " + Resources.Resource.BackupServer, this);

                message.AddIfWrong(_networkParameterAddress, Resources.Resource.Ethernet + " -> " + Resources.Resource.NetworkParameters, this);
            }
        }

        #region Private Methods

        /// <summary>
        /// Builds the nesting: the IP combo box owns the static-address fields, the backup checkbox
        /// owns the backup address and port, and the watchdog checkbox owns its time picker and
        /// reset option.
        /// </summary>
        private void InitializeGroups()
        {
            _primaryServerGroup.Items = new List<ListItemModel> { _primaryServerAddress, _primaryServerPortNumber };

            _backupServerGroup.Items = new List<ListItemModel> { _backupServerAddress, _backupServerPortNumber };
            _networkParameterIP.Items = new List<ListItemModel> { _networkParameterAddress, _networkParameterMask, _networkParameterGate, _networkParameterDns1, _networkParameterDns2 };
            _connectionPrimaryServerGroup.Items = new List<ListItemModel> { _primaryIntervalBetweenSubsequentConnectionAttempts, _primaryNumberOfConnectionAttempts, _primaryAlwaysTryToConnectToPrimaryServer };
            _connectionBackupServerGroup.Items = new List<ListItemModel> { _backupIntervalBetweenSubsequentConnectionAttempts, _backupNumberOfConnectionAttempts, _backupDisconnectAfter };

            NetworkParametersGroup.Items = new List<ListItemModel> { _networkParameterIP };
            ServersGroup.Items = new List<ListItemModel> { _primaryServerGroup, _backupServerGroup };
            ConnectionGroup.Items = new List<ListItemModel> { _testEventsPeriod, _connectionPrimaryServerGroup, _connectionBackupServerGroup };
            _isWatchdog.Items = new List<ListItemModel> { _ethernetReactAfterInactivityTime, _resetDevice };
            CommunicationStabilityGroup.Items = new List<ListItemModel> { _isWatchdog };
        }

        private void AddActions()
        {
            // Shows the five static-address fields when the selected type is not DHCP and hides
            // them when IsDhcp reports true.
            _networkParameterIP.ChangeStateAction = () =>
            {
                var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);

                _networkParameterAddress.IsVisible = !isDhcp;
                _networkParameterMask.IsVisible = !isDhcp;
                _networkParameterGate.IsVisible = !isDhcp;
                _networkParameterDns1.IsVisible = !isDhcp;
                _networkParameterDns2.IsVisible = !isDhcp;
            };

            // Besides the backup fields, this also shows or hides the primary attempt count and
            // the always-try-primary checkbox, so those two appear only while a backup server is
            // enabled.
            _backupServerGroup.ChangeStateAction = () =>
            {
                var isVisible = _backupServerGroup.Checked;

                // Keeps the channel's backup flag equal to the checkbox, so the monitoring channel
                // reflects whether a backup server is in use.
                _channel.BackupServer.IsActive = isVisible;

                _primaryNumberOfConnectionAttempts.IsVisible = isVisible;
                _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = isVisible;

                _backupServerAddress.IsVisible = isVisible;
                _backupServerPortNumber.IsVisible = isVisible;
                _connectionBackupServerGroup.IsVisible = isVisible;
                _backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = isVisible;
                _backupNumberOfConnectionAttempts.IsVisible = isVisible;
                _backupDisconnectAfter.IsVisible = isVisible;
            };

            // Copies each address or port edit into the channel immediately; these writes happen
            // even if the entered text would fail validation.
            _primaryServerAddress.ChangeStateAction = () => { _channel.PrimaryServer.Address = _primaryServerAddress.Value; };
            _primaryServerPortNumber.ChangeStateAction = () => { _channel.PrimaryServer.Port = _primaryServerPortNumber.Value; };
            _backupServerAddress.ChangeStateAction = () => { _channel.BackupServer.Address = _backupServerAddress.Value; };
            _backupServerPortNumber.ChangeStateAction = () => { _channel.BackupServer.Port = _backupServerPortNumber.Value; };
        }

        #endregion Private Methods

        #region Synchronization with memory map

        /// <summary>
        /// Ignores the message content and reloads every control from the current context's config,
        /// so it must run after that config has been replaced.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;
            var globalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);

            _primaryServerAddress.Value = _memoryMapService.GetParam<CpxEthernetPrimaryServerAddress>(config).Value;
            // The stored port is normalised through long.TryParse: "0080" becomes "80", while an
            // empty or non-numeric value such as "abc" becomes an empty string.
            _primaryServerPortNumber.Value = long.TryParse(_memoryMapService.GetParam<CpxEthernetPrimaryServerPortNumber>(config).Value, out long primaryPortNumber) ? primaryPortNumber.ToString() : string.Empty;

            // The address is trimmed before deciding the checkbox, so a backup address of only
            // spaces counts as no backup server.
            var bcpAddr = _memoryMapService.GetParam<CpxEthernetBackupServerAddress>(config).Value.Trim();
            _backupServerAddress.Value = bcpAddr;
            _backupServerPortNumber.Value = long.TryParse(_memoryMapService.GetParam<CpxEthernetBackupServerPortNumber>(config).Value, out long backupPortNumber) ? backupPortNumber.ToString() : string.Empty;
            _backupServerGroup.Checked = !string.IsNullOrEmpty(bcpAddr);

            var address = _memoryMapService.GetParam<CpxEthernetNetworkParametersAddress>(config).Value;
            _networkParameterAddress.Value = address;
            _networkParameterMask.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersMask>(config).Value;
            _networkParameterGate.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersGate>(config).Value;
            _networkParameterDns1.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersDns1>(config).Value;
            _networkParameterDns2.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersDns2>(config).Value;
            // The IP type is set last, after all static fields hold their stored values.
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(address);

            // Stored time values are in ten-millisecond units and are converted to seconds before
            // being matched against the picker lists.
            var eth_testPeriod = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<CpxEthernetTestPeriod>(config).Value);
            _testEventsPeriod.LoadValueFrom(eth_testPeriod);

            var eth_PServer_interval = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<CpxEthernetPrimaryServerInterval>(config).Value);
            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(eth_PServer_interval);

            _primaryNumberOfConnectionAttempts.Value = _memoryMapService.GetParam<CpxEthernetPrimaryServerNumberOfConnectionAttempts>(config).Value;
            // The stored flag has inverted sense: IsNotConnectPrimaryServerFirstEth true leaves
            // the checkbox unchecked, and UpdateContext negates it back.
            _primaryAlwaysTryToConnectToPrimaryServer.Checked = !globalOptions.IsNotConnectPrimaryServerFirstEth;

            var eth_bServer_interval = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<CpxEthernetBackupServerInterval>(config).Value);
            if (eth_bServer_interval == 0) // For configurations that use default values that are never loaded
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = TimeElement.SEC_20;
            else
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(eth_bServer_interval);

            var bServerNumberOfConnectionAttempts = _memoryMapService.GetParam<CpxEthernetBackupServerNumberOfConnectionAttempts>(config).Value;

            // A stored attempt count of zero is replaced by the parameter's Default, as the backup
            // interval and disconnect time fall back to fixed list entries when zero.
            _backupNumberOfConnectionAttempts.Value = bServerNumberOfConnectionAttempts == 0 ? CpxEthernetBackupServerNumberOfConnectionAttempts.Default : bServerNumberOfConnectionAttempts;

            var bServerDisconnectAfterTime = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<CpxEthernetBackupServerDisconnectAfterTime>(config).Value);
            if (bServerDisconnectAfterTime == 0) // For configurations that use default values that are never loaded
                _backupDisconnectAfter.SelectedItem = TimeElement.SEC_30;
            else
                _backupDisconnectAfter.LoadValueFrom(bServerDisconnectAfterTime);

            // The Ethernet watchdog settings are fetched by WatchdogType and spread over the
            // checkbox, the minute picker and the reset option by WatchdogAssistant.
            var tcpCloseAfterTime = _memoryMapService.GetParam<CpxWatchdogSettingsParam>(config, WatchdogType.Ethernet);
            WatchdogAssistant.SetWatchdogControls<CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>(_isWatchdog, _ethernetReactAfterInactivityTime, _resetDevice, tcpCloseAfterTime);

            // Run explicitly after every field is loaded, so backup visibility and the channel's
            // IsActive match the loaded Checked state whether or not setting Checked already
            // triggered the action.
            _backupServerGroup.ChangeStateAction();
        }

        /// <summary>
        /// Writes every control into the given device config; with validates true a failing address
        /// or port is skipped and the config keeps its previous value, with validates false
        /// everything is written as entered.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown) return;

            // Refreshes _channel from the observable device, so the channel updates below go to
            // the device's current Ethernet channel.
            _channel = (EthernetChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);

            var config = device.Config;

            // The global options object is read first, changed at the always-try-primary step, and
            // written back at the end; fields set in between do not affect it.
            var globalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);

            if (!validates || _primaryServerAddress.FieldValidates())
            {
                _memoryMapService.SetParam<CpxEthernetPrimaryServerAddress>(config, _primaryServerAddress.Value);
                _channel.PrimaryServer.Address = _primaryServerAddress.Value;
            }

            if (!validates || _primaryServerPortNumber.FieldValidates())
            {
                // An empty port is written as an empty string. Otherwise the value is normalised
                // through long.TryParse; with validates false, a non-numeric entry is written as
                // entered.
                _memoryMapService.SetParam<CpxEthernetPrimaryServerPortNumber>(config, _primaryServerPortNumber.Value.NormalizePort());
                // The channel receives the raw entered port, not the normalised string written to
                // the config.
                _channel.PrimaryServer.Port = _primaryServerPortNumber.Value;
            }

            // The backup flag is updated before and independently of backup address validation.
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;
            if (!validates || _backupServerAddress.FieldValidates())
            {
                _memoryMapService.SetParam<CpxEthernetBackupServerAddress>(config, _backupServerAddress.Value);
                _channel.BackupServer.Address = _backupServerAddress.Value;
            }
            if (!validates || _backupServerPortNumber.FieldValidates())
            {
                // Same port normalisation as the primary server.
                _memoryMapService.SetParam<CpxEthernetBackupServerPortNumber>(config, _backupServerPortNumber.Value.NormalizePort());
                _channel.BackupServer.Port = _backupServerPortNumber.Value;
            }

            // The if guards only the address write; mask, gate and DNS are written without
            // validation, and all five become empty strings when DHCP is selected.
            var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
            if (!validates || _networkParameterAddress.FieldValidates())
                _memoryMapService.SetParam<CpxEthernetNetworkParametersAddress>(config, isDhcp ? "" : _networkParameterAddress.Value);
            _memoryMapService.SetParam<CpxEthernetNetworkParametersMask>(config, isDhcp ? "" : _networkParameterMask.Value);
            _memoryMapService.SetParam<CpxEthernetNetworkParametersGate>(config, isDhcp ? "" : _networkParameterGate.Value);
            _memoryMapService.SetParam<CpxEthernetNetworkParametersDns1>(config, isDhcp ? "" : _networkParameterDns1.Value);
            _memoryMapService.SetParam<CpxEthernetNetworkParametersDns2>(config, isDhcp ? "" : _networkParameterDns2.Value);

            // Each time picker returns seconds, which are converted to ten-millisecond units and
            // cast to uint, the inverse of the conversion in Initialize.
            var eth_testPeriod = _testEventsPeriod.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxEthernetTestPeriod>(config, (uint)Converters.SecondsToTenMiliseconds(eth_testPeriod));

            var eth_PServer_interval = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxEthernetPrimaryServerInterval>(config, (uint)Converters.SecondsToTenMiliseconds(eth_PServer_interval));
            _memoryMapService.SetParam<CpxEthernetPrimaryServerNumberOfConnectionAttempts>(config, (uint)_primaryNumberOfConnectionAttempts.Value);

            // Negated to match the stored flag's inverted sense, e.g. a checked box stores false.
            globalOptions.IsNotConnectPrimaryServerFirstEth = !_primaryAlwaysTryToConnectToPrimaryServer.Checked;

            var eth_bServer_interval = _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxEthernetBackupServerInterval>(config, (uint)Converters.SecondsToTenMiliseconds(eth_bServer_interval));

            _memoryMapService.SetParam<CpxEthernetBackupServerNumberOfConnectionAttempts>(config, (uint)_backupNumberOfConnectionAttempts.Value);

            var eth_bServer_timeout = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxEthernetBackupServerDisconnectAfterTime>(config, (uint)Converters.SecondsToTenMiliseconds(eth_bServer_timeout));

            // WatchdogAssistant combines the checkbox, minute picker and reset option into one
            // Ethernet watchdog settings parameter, which is then written whole.
            var tcpConnectionSetting = WatchdogAssistant.GetWatchdogParams<CpxWatchdogSettingsParam, CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>(WatchdogType.Ethernet, _isWatchdog, _ethernetReactAfterInactivityTime, _resetDevice);

            _memoryMapService.SetParam(config, tcpConnectionSetting);

            _memoryMapService.SetParam(config, globalOptions);

            _logger.Info($"{this} updated context");
        }

        #endregion Synchronization with memory map

        /// <summary>
        /// Reacts only when the list names this channel's type; a null list yields null from the ?.
        /// call, and comparing it with true then skips the clear.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true) { ClearChannelFromMap(message.Device); }
        }

        /// <summary>
        /// Sets the Ethernet priority to 0 and blanks both server addresses and ports; network
        /// parameters, timing values and watchdog settings stay as they are.
        /// </summary>
        private void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<CpxEthernetPriority>(device.Config, 0);
            _memoryMapService.SetParam<CpxEthernetPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxEthernetPrimaryServerPortNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxEthernetBackupServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxEthernetBackupServerPortNumber>(device.Config, string.Empty);
        }
    }
}
