/*
 * Edits the Ethernet transmitter settings of a device configuration: primary and backup server
 * addresses and ports, static or DHCP network parameters, connection retry timing and the Ethernet
 * watchdog. The constructor builds the list items, nests them into four display groups, wires
 * their change actions and subscribes to messenger messages. A NewConfigurationMessage runs
 * Initialize, which reads memory-map parameters into the items. UpdateContext writes them back and
 * mirrors server data into the monitored EthernetChannel held in _channel. The dual-path flag
 * arrives through DualPathChangedMessage and is also applied at the end of Initialize; while it is
 * set, the backup-server controls are hidden.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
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

namespace VALNOTEC.Config.Two.Core.ViewModels {
	public class EthernetTransmitterViewModel : BaseViewModel, IConnectionChannel, IContextUpdater {
		private GroupListItemModel _networkParametersGroup;
		private GroupListItemModel _serversGroup;
		private GroupListItemModel _connectionGroup;
		private GroupListItemModel _communicationStabilityGroup;
		private readonly HeaderListItemModel _primaryServerGroup;
		private readonly TextListItemModel _primaryServerAddress;
		private readonly TextNumericPortListItemModel _primaryServerPortNumber;
		private readonly CheckableListItemModel _backupServerGroup;
		private readonly TextListItemModel _backupServerAddress;
		private readonly TextNumericPortListItemModel _backupServerPortNumber;
		private readonly ComboBoxListItemModel _networkParameterIP;
		private readonly TextListItemModel _networkParameterAddress;
		private readonly TextListItemModel _networkParameterMask;
		private readonly TextListItemModel _networkParameterGate;
		private readonly TextListItemModel _networkParameterDns1;
		private readonly TextListItemModel _networkParameterDns2;
		private readonly ComboBoxTimeItemModel _testEventsPeriod;
		private readonly HeaderListItemModel _connectionPrimaryServerGroup;
		private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts;
		private readonly SliderListItemModel _primaryNumberOfConnectionAttempts;
		private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer;
		private readonly HeaderListItemModel _connectionBackupServerGroup;
		private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts;
		private readonly SliderListItemModel _backupNumberOfConnectionAttempts;
		private readonly ComboBoxTimeItemModel _backupDisconnectAfter;
		private readonly CheckableListItemModel _isWatchdog;
		private readonly ComboBoxTimeItemModel _ethernetReactAfterInactivityTime;
		private readonly CheckableListItemModel _resetDevice;
		/// <summary>
		/// Target of the address and port change actions and of BackupServer.IsActive. It starts as
		/// a fresh EthernetChannel so those writes have an object before a device is seen.
		/// ViewAppearing and UpdateContext replace it with the device's Ethernet monitoring
		/// channel.
		/// </summary>
		private EthernetChannel _channel;
		/// <summary>
		/// Last dual-path state received. While true, the backup server checkbox and every
		/// backup-dependent item stay hidden, whatever the checkbox holds.
		/// </summary>
		private bool _isDualPath;
		/// <summary>
		/// Guards the one-time insertion of the extended time values in Initialize. Without it,
		/// each new configuration would prepend the same entries again.
		/// </summary>
		private bool _extendedValuesAdded;
		private readonly IMemoryMapService _memoryMapService;
		private readonly IDataContext _context;

		public GroupListItemModel NetworkParametersGroup {
			get => _networkParametersGroup;
			set => SetProperty(ref _networkParametersGroup, value);
		}

		public GroupListItemModel ServersGroup {
			get => _serversGroup;
			set => SetProperty(ref _serversGroup, value);
		}

		public GroupListItemModel ConnectionGroup {
			get => _connectionGroup;
			set => SetProperty(ref _connectionGroup, value);
		}

		public GroupListItemModel CommunicationStabilityGroup {
			get => _communicationStabilityGroup;
			set => SetProperty(ref _communicationStabilityGroup, value);
		}

		/// <summary>
		/// Order matters here: _context is assigned before InitializeGroups, which reads the DNS
		/// support flag, and _channel exists before the subscriptions that can call
		/// SetBackupServerParamsVisibility. The port items take _messenger from the base class, so
		/// they are built after the other fields.
		/// </summary>
		public EthernetTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context) {
			_networkParametersGroup = new GroupListItemModel {
				Text = Resource.NetworkParameters,
			};
			_serversGroup = new GroupListItemModel {
				Text = Resource.Servers,
			};
			_connectionGroup = new GroupListItemModel {
				Text = Resource.Connection,
			};
			_communicationStabilityGroup = new GroupListItemModel {
				Text = Resource.CommunicationStability,
			};
			_primaryServerGroup = new HeaderListItemModel {
				Text = Resource.PrimaryServer,
			};
			// The primary and backup addresses, the port fields and the IP address are the only
			// text items given a ValueRegexAction. They are also the only fields checked in
			// Validate and gated by FieldValidates in UpdateContext.
			_primaryServerAddress = new TextListItemModel(31) {
				Text = Resource.Address,
				ValueRegexAction = Functions.IsValidBasicText,
				Hint = Resource.ServerAddressHint
			};
			_backupServerGroup = new CheckableListItemModel {
				Text = Resource.BackupServer,
			};
			_backupServerAddress = new TextListItemModel(31) {
				Text = Resource.Address,
				IsVisible = false,
				ValueRegexAction = Functions.IsValidBasicText,
				Hint = Resource.ServerAddressHint
			};
			// The selected IpType drives, through the change action set in AddActions, whether the
			// static address, mask, gate and DNS fields are shown.
			_networkParameterIP = new ComboBoxListItemModel {
				Text = Resource.Ip,
				ComboBoxItems = new List<object> {
					IpType.Static,
					IpType.DHCP
				}
			};
			_networkParameterAddress = new TextListItemModel(15) {
				Text = Resource.AddressIP,
				IsVisible = false,
				ValueRegexAction = Functions.IsValidBasicText,
				Hint = Resource.AddressIPHint
			};
			_networkParameterMask = new TextListItemModel(15) {
				Text = Resource.Mask,
				IsVisible = false,
				Hint = Resource.MaskHint
			};
			_networkParameterGate = new TextListItemModel(15) {
				Text = Resource.Gate,
				IsVisible = false,
				Hint = Resource.GateHint
			};
			_networkParameterDns1 = new TextListItemModel(15) {
				Text = Resource.DNS1,
				IsVisible = false,
				Hint = Resource.DNS1Hint
			};
			_networkParameterDns2 = new TextListItemModel(15) {
				Text = Resource.DNS2,
				IsVisible = false,
				Hint = Resource.DNS2Hint
			};
			// Custom values range from 20 seconds to 3 * 24 * 60 * 60 = 259200 seconds (three
			// days). Initialize lowers the minimum to 10 when the device supports extended
			// Ethernet values.
			_testEventsPeriod = new ComboBoxTimeItemModel {
				Text = Resource.TestEventsPeriod,
				ComboBoxItems = TimeElementFactory.DualPathConnectivityTestPeriodBackupChannel.Cast<object>().ToList(),
				CustomValueSelector = new NumericListItemModel {
					Text = Resource.TestEventsPeriod,
					Min = 20,
					Max = 3 * 24 * 60 * 60,
					Sufix = Resource.UnitSecondSufix
				},
				CustomValueType = TimeType.SEC
			};
			_connectionPrimaryServerGroup = new HeaderListItemModel {
				Text = Resource.PrimaryServer
			};
			// Custom intervals run from 70 to 1275 seconds unless Initialize lowers the minimum to
			// 10. The backup interval item below uses the same range and the same preset list.
			_primaryIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel {
				Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
				ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>().ToList(),
				CustomValueSelector = new NumericListItemModel {
					Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
					Min = 70,
					Max = 1275,
					Sufix = Resource.UnitSecondSufix
				},
				CustomValueType = TimeType.SEC
			};
			_primaryNumberOfConnectionAttempts = new SliderListItemModel {
				Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer,
				Min = 1,
				Max = 100
			};
			_primaryAlwaysTryToConnectToPrimaryServer = new CheckableListItemModel {
				Text = Resource.AlwaysTryToConnectToPrimaryServerAtFirst
			};
			_connectionBackupServerGroup = new HeaderListItemModel {
				Text = Resource.BackupServer,
				IsVisible = false
			};
			_backupIntervalBetweenSubsequentConnectionAttempts = new ComboBoxTimeItemModel {
				Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
				ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>().ToList(),
				IsVisible = false,
				CustomValueSelector = new NumericListItemModel {
					Text = Resource.IntervalBetweenSubsequentConnectionAttempts,
					Min = 70,
					Max = 1275,
					Sufix = Resource.UnitSecondSufix
				},
				CustomValueType = TimeType.SEC
			};
			_backupNumberOfConnectionAttempts = new SliderListItemModel {
				Text = Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,
				Min = 1,
				Max = 100,
				IsVisible = false
			};
			// Custom disconnect times run from 15 to 24 * 60 * 60 = 86400 seconds. Any selection
			// here also checks the primary-first option, through AddActions.
			_backupDisconnectAfter = new ComboBoxTimeItemModel {
				Text = Resource.DisconnectAfter,
				ComboBoxItems = TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(),
				IsVisible = false,
				CustomValueSelector = new NumericListItemModel {
					Text = Resource.DisconnectAfter,
					Min = 15,
					Max = 24 * 60 * 60,
					Sufix = Resource.UnitSecondSufix
				},
				CustomValueType = TimeType.SEC
			};
			_isWatchdog = new CheckableListItemModel {
				Text = Resource.MonitorEventState__StateGeneral__ETH_WATCHDOG,
			};
			// Unlike the other time items, it has no custom value selector and works in minutes
			// rather than seconds.
			_ethernetReactAfterInactivityTime = new ComboBoxTimeItemModel {
				Text = Resource.AfterTime,
				ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
				CustomValueType = TimeType.MIN
			};
			_resetDevice = new CheckableListItemModel {
				Text = Resource.DeviceReset,
			};
			_memoryMapService = memoryMapService;
			_context = context;
			_primaryServerPortNumber = new TextNumericPortListItemModel(5, _messenger) {
				Text = Resource.Port,
				ValueRegexAction = Functions.IsValidPort,
				Hint = Resource.PortNumberHint
			};
			_backupServerPortNumber = new TextNumericPortListItemModel(5, _messenger) {
				Text = Resource.Port,
				ValueRegexAction = Functions.IsValidPort,
				Hint = Resource.PortNumberHint,
				IsVisible = false
			};
			Title = Resource.Ethernet;
			InitializeGroups();
			AddActions();
			_channel = new EthernetChannel();
			// Strong references keep the handlers alive for as long as the tokens are held in
			// _subscriptionTokens.
			_subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.Subscribe<DualPathChangedMessage>(DualPathChanged, MvxReference.Strong));
		}

		/// <summary>
		/// Collects matches from all four groups into one result group headed by the view title,
		/// and only while the view is shown. Each view model contributes its own group to the
		/// shared message.
		/// </summary>
		private void Search(SearchMessage message) {
			if (!IsShown) {
				return;
			}

			var searchedElementsGroup = new SearchedElementsGroup {
				Header = Title
			};
			SearchAssistant.AddGroup(this, _serversGroup, searchedElementsGroup, message.SearchText);
			SearchAssistant.AddGroup(this, _connectionGroup, searchedElementsGroup, message.SearchText);
			SearchAssistant.AddGroup(this, _communicationStabilityGroup, searchedElementsGroup, message.SearchText);
			SearchAssistant.AddGroup(this, _networkParametersGroup, searchedElementsGroup, message.SearchText);
			message.SearchElementsGroups.Add(searchedElementsGroup);
		}

		public bool IsShown { get; set; }
		public ChannelType ChannelType => ChannelType.Ethernet;

		/// <summary>
		/// Reapplies the backup visibility rules, which may have changed while the view was hidden.
		/// This happens before _channel is refreshed, so the IsActive flag set here goes to the
		/// channel object held until now.
		/// </summary>
		public override void ViewAppearing() {
			_backupServerGroup.IsVisible = !_isDualPath;
			if (!_isDualPath) {
				SetBackupServerParamsVisibility(_backupServerGroup.Checked);
			}

			_channel = (EthernetChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);
		}

		/// <summary>
		/// With dual path off, the checkbox is shown and its checked state decides the backup
		/// items. With dual path on, the items are hidden by passing false, and then the checkbox
		/// itself is hidden. For example, if dual path turns on while backup is checked, the
		/// address, port and timing items disappear but Checked stays true.
		/// </summary>
		protected void DualPathChanged(DualPathChangedMessage message) {
			_isDualPath = message.IsDualPathSelected;
			if (!_isDualPath) {
				_backupServerGroup.IsVisible = !_isDualPath;
				SetBackupServerParamsVisibility(_backupServerGroup.Checked);
			} else {
				SetBackupServerParamsVisibility(!_isDualPath);
				_backupServerGroup.IsVisible = !_isDualPath;
			}
			// Initialize sends this message with UpdateContext false, so loading a configuration
			// does not immediately write it back.
			if (message.UpdateContext) {
				UpdateContext(_context.CurrentContext);
			}
		}
		
		/// <summary>
		/// Each entry is labelled with a path such as Ethernet -&gt; Primary Server, built from
		/// resources, so the user can locate the failing field.
		/// </summary>
		private void Validate(ValidateMessage message) {
			if (!IsShown) {
				return;
			}

			message.AddIfWrong(_primaryServerAddress, Resource.Ethernet + " -> " + Resource.PrimaryServer, this);
			message.AddIfWrong(_primaryServerPortNumber, Resource.Ethernet + " -> " + Resource.PrimaryServer, this);
			message.AddIfWrong(_backupServerAddress, Resource.Ethernet + " -> " + Resource.BackupServer, this);
			message.AddIfWrong(_backupServerPortNumber, Resource.Ethernet + " -> " + Resource.BackupServer, this);
			message.AddIfWrong(_networkParameterAddress, Resource.Ethernet + " -> " + Resource.NetworkParameters, this);
		}

		/// <summary>
		/// Builds the nesting: the backup checkbox owns its address and port, the IP combo owns the
		/// static-address fields, and the watchdog checkbox owns its timeout and reset items. The
		/// DNS fields are appended only if the device supports DNS at construction time.
		/// </summary>
		private void InitializeGroups() {
			_primaryServerGroup.Items = new List<ListItemModel> {
				_primaryServerAddress,
				_primaryServerPortNumber
			};
			_backupServerGroup.Items = new List<ListItemModel> {
				_backupServerAddress,
				_backupServerPortNumber
			};
			_networkParameterIP.Items = new List<ListItemModel> {
				_networkParameterAddress,
				_networkParameterMask,
				_networkParameterGate,
			};
			if (_context.CurrentContext.Properties.Support.DNS) {
				_networkParameterIP.Items.Add(_networkParameterDns1);
				_networkParameterIP.Items.Add(_networkParameterDns2);
			}

			_connectionPrimaryServerGroup.Items = new List<ListItemModel> {
				_primaryIntervalBetweenSubsequentConnectionAttempts,
				_primaryNumberOfConnectionAttempts,
				_primaryAlwaysTryToConnectToPrimaryServer
			};
			_connectionBackupServerGroup.Items = new List<ListItemModel> {
				_backupIntervalBetweenSubsequentConnectionAttempts,
				_backupNumberOfConnectionAttempts,
				_backupDisconnectAfter
			};
			NetworkParametersGroup.Items = new List<ListItemModel> {
				_networkParameterIP,
			};
			ServersGroup.Items = new List<ListItemModel> {
				_primaryServerGroup,
				_backupServerGroup,
			};
			ConnectionGroup.Items = new List<ListItemModel> {
				_testEventsPeriod,
				_connectionPrimaryServerGroup,
				_connectionBackupServerGroup
			};
			_isWatchdog.Items = new List<ListItemModel> {
				_ethernetReactAfterInactivityTime,
				_resetDevice
			};
			CommunicationStabilityGroup.Items = new List<ListItemModel> {
				_isWatchdog,
			};
		}

		private void AddActions() {
			// DHCP hides the manual address fields. The DNS fields are touched only when they were
			// added to the list, matching the check in InitializeGroups.
			_networkParameterIP.ChangeStateAction = () => {
				bool isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
				_networkParameterAddress.IsVisible = !isDhcp;
				_networkParameterMask.IsVisible = !isDhcp;
				_networkParameterGate.IsVisible = !isDhcp;
				if (_context.CurrentContext.Properties.Support.DNS) {
					_networkParameterDns1.IsVisible = !isDhcp;
					_networkParameterDns2.IsVisible = !isDhcp;
				}
			};

			_backupServerGroup.ChangeStateAction = () => {
				SetBackupServerParamsVisibility(_backupServerGroup.Checked);
			};

			// Choosing any disconnect-after value forces the primary-first option on.
			_backupDisconnectAfter.ChangeStateAction = () => {
				_primaryAlwaysTryToConnectToPrimaryServer.Checked = true;
			};

			// These actions copy typed values into _channel as they change, so the monitoring
			// channel reflects edits before UpdateContext runs.
			_primaryServerAddress.ChangeStateAction = () => _channel.PrimaryServer.Address = _primaryServerAddress.Value;
			_primaryServerPortNumber.ChangeStateAction = () => _channel.PrimaryServer.Port = _primaryServerPortNumber.Value;

			_backupServerAddress.ChangeStateAction = () => _channel.BackupServer.Address = _backupServerAddress.Value;
			_backupServerPortNumber.ChangeStateAction = () => _channel.BackupServer.Port = _backupServerPortNumber.Value;
		}

		/// <summary>
		/// Besides the backup address, port and timing items, this also shows or hides the primary
		/// attempts count and the primary-first option. Those apply only when a backup server
		/// exists. It also sets the channel's BackupServer.IsActive, so _channel must not be null
		/// here.
		/// </summary>
		private void SetBackupServerParamsVisibility(bool isBackupServer) {
			_channel.BackupServer.IsActive = isBackupServer;
			_backupServerAddress.IsVisible = isBackupServer;
			_backupServerPortNumber.IsVisible = isBackupServer;

			_connectionBackupServerGroup.IsVisible = isBackupServer;
			_backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = isBackupServer;
			_backupNumberOfConnectionAttempts.IsVisible = isBackupServer;
			_backupDisconnectAfter.IsVisible = isBackupServer;

			_primaryNumberOfConnectionAttempts.IsVisible = isBackupServer;
			_primaryAlwaysTryToConnectToPrimaryServer.IsVisible = isBackupServer;
			// On enabling, the primary-first option follows the disconnect-after value: 0 leaves
			// it unchecked, and any other value checks it. At the end of Initialize this overrides
			// the loaded IsConnectPrimaryServerFirstEth whenever backup is checked and dual path
			// is off.
			if (isBackupServer) {
				_primaryAlwaysTryToConnectToPrimaryServer.Checked = _backupDisconnectAfter.SelectedValueObservable.Value != 0;
			}
		}

		/// <summary>
		/// Reads every Ethernet parameter from the current configuration into the items. It ends by
		/// applying the dual-path state from the global options, which sets visibility and may
		/// recompute the primary-first option.
		/// </summary>
		private void Initialize(NewConfigurationMessage message) {
			var config = _context.CurrentContext.Config;
			var options = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
			_primaryServerAddress.Value = _memoryMapService.GetParam<TransmitterEthernetPrimaryServerAddress>(config).Value;
			// Ports go through long.TryParse, so "0080" shows as "80" and a non-numeric stored
			// value shows as empty.
			_primaryServerPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterEthernetPrimaryServerPortNumber>(config).Value, out var primaryPort) ? primaryPort.ToString() : string.Empty;
			var backupServerAddress = _memoryMapService.GetParam<TransmitterEthernetBackupServerAddress>(config).Value.Trim();
			_backupServerAddress.Value = backupServerAddress;
			_backupServerPortNumber.Value = long.TryParse(_memoryMapService.GetParam<TransmitterEthernetBackupServerPortNumber>(config).Value, out var backupPort) ? backupPort.ToString() : string.Empty;
			// The backup checkbox is derived from the trimmed address: a blank or whitespace-only
			// address means no backup server.
			_backupServerGroup.Checked = !string.IsNullOrEmpty(backupServerAddress);
			string networkParameterAddress = _memoryMapService.GetParam<TransmitterEthernetNetworkParametersAddress>(config).Value;
			_networkParameterAddress.Value = networkParameterAddress;
			_networkParameterMask.Value = _memoryMapService.GetParam<TransmitterEthernetNetworkParametersMask>(config).Value;
			_networkParameterGate.Value = _memoryMapService.GetParam<TransmitterEthernetNetworkParametersGate>(config).Value;
			if (_context.CurrentContext.Properties.Support.DNS) {
				_networkParameterDns1.Value = _memoryMapService.GetParam<TransmitterEthernetNetworkParametersDns1>(config).Value;
				_networkParameterDns2.Value = _memoryMapService.GetParam<TransmitterEthernetNetworkParametersDns2>(config).Value;
			}

			// The IP mode is not stored separately; it is inferred from the stored address string
			// through IpUtils.GetIpType.
			_networkParameterIP.SelectedItem = IpUtils.GetIpType(networkParameterAddress);
			
			// These changes mutate the shared item lists and selector minimums in place, so they
			// are applied only once, on the first new configuration message that reports support.
			// The test-period list grows by one entry and the interval lists by six.
			if (_context.CurrentContext.Properties.Support.ExtendedEthernetValues && !_extendedValuesAdded) {
				_extendedValuesAdded = true;
				(_testEventsPeriod.CustomValueSelector as NumericListItemModel).Min = 10;
				// The test-period list is changed in place with SEC_10 at its head. The interval
				// lists below are replaced by new lists where the six extended values come first,
				// followed by the original presets.
				_testEventsPeriod.ComboBoxItems.Insert(0, TimeElement.SEC_10);
				var extendedValues = new [] {
					TimeElement.SEC_10, TimeElement.SEC_15, TimeElement.SEC_20, 
					TimeElement.SEC_30, TimeElement.SEC_45, TimeElement.MIN_1, 
				};

				(_primaryIntervalBetweenSubsequentConnectionAttempts.CustomValueSelector as NumericListItemModel).Min = 10;
				_primaryIntervalBetweenSubsequentConnectionAttempts.ComboBoxItems = extendedValues
					.Cast<object>()
					.Concat(_primaryIntervalBetweenSubsequentConnectionAttempts.ComboBoxItems).ToList();
				
				(_backupIntervalBetweenSubsequentConnectionAttempts.CustomValueSelector as NumericListItemModel).Min = 10;
				_backupIntervalBetweenSubsequentConnectionAttempts.ComboBoxItems = extendedValues
					.Cast<object>()
					.Concat(_backupIntervalBetweenSubsequentConnectionAttempts.ComboBoxItems).ToList();
			}

			// Stored times are read through TenMilisecondsToSeconds and written in UpdateContext
			// through SecondsToTenMiliseconds, so the two conversions must stay paired.
			var testPeriod = _memoryMapService.GetParam<TransmitterEthernetTestPeriod>(config).Value.TenMilisecondsToSeconds();
			_testEventsPeriod.LoadValueFrom(testPeriod, false);

			var primaryInterval = _memoryMapService.GetParam<TransmitterEthernetPrimaryServerInterval>(config).Value.TenMilisecondsToSeconds();
			_primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(primaryInterval, true);
			_primaryNumberOfConnectionAttempts.Value = _memoryMapService.GetParam<TransmitterEthernetPrimaryServerNumberOfConnectionAttempts>(config).Value;
			_primaryAlwaysTryToConnectToPrimaryServer.Checked = options.IsConnectPrimaryServerFirstEth;

			var backupInterval = _memoryMapService.GetParam<TransmitterEthernetBackupServerInterval>(config).Value.TenMilisecondsToSeconds();
			// A stored interval of 0 selects the first preset instead, falling back to
			// MIN_1_SEC_10 only if that entry is null. After the extended values are added, the
			// first preset is SEC_10.
			if (backupInterval == 0) {
				_backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = _backupIntervalBetweenSubsequentConnectionAttempts.ComboBoxItems.First() ?? TimeElement.MIN_1_SEC_10;
			}
			else {
				_backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(backupInterval, true);
			}
			var backupAttemptsCount = _memoryMapService.GetParam<TransmitterEthernetBackupServerNumberOfConnectionAttempts>(config).Value;
			// A stored count of 0 is shown as the parameter's Default instead of zero.
			_backupNumberOfConnectionAttempts.Value = backupAttemptsCount == 0 ? TransmitterEthernetBackupServerNumberOfConnectionAttempts.Default : backupAttemptsCount;
			var disconnectBackupAfter = _memoryMapService.GetParam<TransmitterEthernetBackupServerDisconnectAfterTime>(config).Value.TenMilisecondsToSeconds();
			// A stored disconnect time of 0 maps to the INACTIVE entry rather than to a numeric
			// value.
			if (disconnectBackupAfter == 0) {
				_backupDisconnectAfter.SelectedItem = TimeElement.INACTIVE;
			} else {
				_backupDisconnectAfter.LoadValueFrom(disconnectBackupAfter, false);
			}
			var watchdog = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(config, WatchdogType.Ethernet);
			WatchdogAssistant.SetWatchdogControls(_isWatchdog, _ethernetReactAfterInactivityTime, _resetDevice, watchdog);

			// These five backup-related settings are flagged with the device's wired-only support
			// flag, and each gets the tooltip saying a wireless connection will not save it.
			var settings = new ListItemModel[] {_backupServerGroup, _primaryNumberOfConnectionAttempts, _primaryAlwaysTryToConnectToPrimaryServer,
				_backupNumberOfConnectionAttempts, _backupDisconnectAfter};
			foreach (var setting in settings) {
				setting.IsWiredOnlySetting = _context.CurrentContext.Properties.Support.SettingsSavedByWiredConnectionOnly;
				setting.Tooltip = Resource.SettingWontBeSavedByWirelessConnection.FormatTemplateWith();
			}

			DualPathChanged(new DualPathChangedMessage(this) {IsDualPathSelected = options.IsDualPath, UpdateContext = false});
		}

		/// <summary>
		/// Writes the items back into the given device's configuration and mirrors server data into
		/// the refreshed Ethernet channel. It does nothing while the view is hidden. With validates
		/// true, a field that fails FieldValidates is skipped and its stored parameter keeps its
		/// previous value; with false, every field is written as entered.
		/// </summary>
		public void UpdateContext(IDevice device, bool validates = true) {
			if (!IsShown) {
				return;
			}
			
			_channel = (EthernetChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Ethernet);
			var config = device.Config;
			// The global options are read here, changed through IsConnectPrimaryServerFirstEth
			// below and written back at the end. The final SetParam must stay after that
			// assignment.
			var options = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
			if (!validates || _primaryServerAddress.FieldValidates()) {
				_memoryMapService.SetParam<TransmitterEthernetPrimaryServerAddress>(config, _primaryServerAddress.Value);
				_channel.PrimaryServer.Address = _primaryServerAddress.Value;
			}

			if (!validates || _primaryServerPortNumber.FieldValidates()) {
				// An empty port is stored as an empty string. A value that does not parse as a
				// number, which can happen when validates is false, is stored as entered.
				_memoryMapService.SetParam<TransmitterEthernetPrimaryServerPortNumber>(config,
					_primaryServerPortNumber.Value.NormalizePort());
				_channel.PrimaryServer.Port = _primaryServerPortNumber.Value;
			}

			// The backup active flag follows the checkbox even when its address or port fails
			// validation.
			_channel.BackupServer.IsActive = _backupServerGroup.Checked;
			if (!validates || _backupServerAddress.FieldValidates()) {
				_memoryMapService.SetParam<TransmitterEthernetBackupServerAddress>(config, _backupServerAddress.Value);
				_channel.BackupServer.Address = _backupServerAddress.Value;
			}

			if (!validates || _backupServerPortNumber.FieldValidates()) {
				_memoryMapService.SetParam<TransmitterEthernetBackupServerPortNumber>(config,
					_backupServerPortNumber.Value.NormalizePort());
				_channel.BackupServer.Port = _backupServerPortNumber.Value;
			}

			// Under DHCP the address, mask, gate and DNS parameters are all stored as empty
			// strings, whatever the hidden fields still hold. The mask, gate and DNS values are
			// written without a validation gate.
			var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
			if (!validates || _networkParameterAddress.FieldValidates()) {
				_memoryMapService.SetParam<TransmitterEthernetNetworkParametersAddress>(config, isDhcp ? "" : _networkParameterAddress.Value);
			}

			_memoryMapService.SetParam<TransmitterEthernetNetworkParametersMask>(config, isDhcp ? "" : _networkParameterMask.Value);
			_memoryMapService.SetParam<TransmitterEthernetNetworkParametersGate>(config, isDhcp ? "" : _networkParameterGate.Value);
			if (_context.CurrentContext.Properties.Support.DNS) {
				_memoryMapService.SetParam<TransmitterEthernetNetworkParametersDns1>(config, isDhcp ? "" : _networkParameterDns1.Value);
				_memoryMapService.SetParam<TransmitterEthernetNetworkParametersDns2>(config, isDhcp ? "" : _networkParameterDns2.Value);
			}

			// Each time item is read in seconds, converted with SecondsToTenMiliseconds and cast
			// to uint. For a 30-second test period, the stored value is whatever that conversion
			// yields for 30.
			double testPeriodSeconds = _testEventsPeriod.SelectedValueInCustomValueType.Value;
			_memoryMapService.SetParam<TransmitterEthernetTestPeriod>(config,
				(uint)testPeriodSeconds.SecondsToTenMiliseconds());

			double primaryTimeBetweenAttempts = _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
			_memoryMapService.SetParam<TransmitterEthernetPrimaryServerInterval>(config,
				(uint) primaryTimeBetweenAttempts.SecondsToTenMiliseconds());
			_memoryMapService.SetParam<TransmitterEthernetPrimaryServerNumberOfConnectionAttempts>(config,
				(uint) _primaryNumberOfConnectionAttempts.Value);
			options.IsConnectPrimaryServerFirstEth = _primaryAlwaysTryToConnectToPrimaryServer.Checked;

			double backupTimeBetweenAttempts = _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;
			_memoryMapService.SetParam<TransmitterEthernetBackupServerInterval>(config,
				(uint) backupTimeBetweenAttempts.SecondsToTenMiliseconds());
			_memoryMapService.SetParam<TransmitterEthernetBackupServerNumberOfConnectionAttempts>(config,
				(uint) _backupNumberOfConnectionAttempts.Value);

			double disconnectBackupAfter = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;
			_memoryMapService.SetParam<TransmitterEthernetBackupServerDisconnectAfterTime>(config,
				(uint) disconnectBackupAfter.SecondsToTenMiliseconds());

			// The watchdog parameter is built from the existing Ethernet watchdog options and the
			// three watchdog controls, then stored alongside the global options.
			var watchdogOptions = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(config, (int)WatchdogType.Ethernet);
			var watchdog = WatchdogAssistant.SetWatchdogParams<TransmitterWatchdogSettingsParam, TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>(
				WatchdogType.Ethernet, watchdogOptions, _isWatchdog, _ethernetReactAfterInactivityTime, _resetDevice);
			_memoryMapService.SetParam(config, watchdog);
			_memoryMapService.SetParam(config, options);
			_logger.Info($"{this} updated context");
		}
		
		/// <summary>
		/// Acts only when the message lists the Ethernet channel type; a null list clears nothing.
		/// </summary>
		private void ClearChannelFromMap(ClearChannelFromMapMessage message) {
			if (message.ChannelsToClear?.Contains(ChannelType) ?? false) {
				ClearChannelFromMap(message.Device);
			}
		}

		/// <summary>
		/// Sets the Ethernet priority to 0 and empties both server addresses and ports. The
		/// network, timing and watchdog parameters are left as they are.
		/// </summary>
		private void ClearChannelFromMap(IDevice device) {
			_memoryMapService.SetParam<TransmitterEthernetPriority>(device.Config, 0);
			_memoryMapService.SetParam<TransmitterEthernetPrimaryServerAddress>(device.Config, string.Empty);
			_memoryMapService.SetParam<TransmitterEthernetPrimaryServerPortNumber>(device.Config, string.Empty);
			_memoryMapService.SetParam<TransmitterEthernetBackupServerAddress>(device.Config, string.Empty);
			_memoryMapService.SetParam<TransmitterEthernetBackupServerPortNumber>(device.Config, string.Empty);
		}
	}
}
