/*
 * Drives the Wi-Fi settings page of the device configurator. It turns the Wi-Fi part of the
 * device's memory-map configuration into a tree of editable list items under four sections, and
 * writes the edited values back. The constructor creates the items, nests them with
 * InitializeGroups and attaches callbacks with AddActions. It then subscribes to messenger events:
 * NewConfigurationMessage loads values through Initialize, and the validate, search and clear
 * messages are served by the methods of the same names. UpdateContext writes the items back into a
 * device's configuration. The class also keeps a WifiChannel in `_channel`, which the address,
 * port and backup-server callbacks update directly whenever the user edits them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.CPX.CustomParams;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using Resources = GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Acts as both the page view model and the Wi-Fi connection channel. IContextUpdater lets
    /// outside code request a write-back of the edited values through UpdateContext.
    /// </summary>
    public class WifiViewModel : BrabeTia.MvvmApp.ViewModels.BaseViewModel, IConnectionChannel, IContextUpdater

    {
        /// <summary>
        /// Top-level section shown on the page; its Items list is filled in InitializeGroups, so
        /// the initializer sets only the caption.
        /// </summary>
        private BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel _networkParametersGroup =
            new BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel

            {
                Text = Resources.Resource.NetworkParameters
            };

        /// <summary>
        /// Bound by the view; the setter goes through SetProperty so that replacing the whole
        /// section raises a change notification.
        /// </summary>
        public BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel NetworkParametersGroup

        {
            get => _networkParametersGroup;

            set => SetProperty(ref _networkParametersGroup, value);
        }


        private BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel _serversGroup =
            new BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel

            {
                Text = Resources.Resource.Servers
            };

        public BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel ServersGroup

        {
            get => _serversGroup;

            set => SetProperty(ref _serversGroup, value);
        }


        private BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel _connectionGroup =
            new BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel

            {
                Text = Resources.Resource.Connection
            };

        public BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel ConnectionGroup

        {
            get => _connectionGroup;

            set => SetProperty(ref _connectionGroup, value);
        }


        private BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel _communicationStabilityGroup =
            new BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel

            {
                Text = Resources.Resource.CommunicationStability
            };

        public BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel CommunicationStabilityGroup

        {
            get => _communicationStabilityGroup;

            set => SetProperty(ref _communicationStabilityGroup, value);
        }


        /// <summary>
        /// Plain header that only groups the primary address and port; unlike the backup entry it
        /// has no checkbox, because a primary server is always configured.
        /// </summary>
        private readonly HeaderListItemModel _primaryServerGroup = new HeaderListItemModel

        {
            Text = Resources.Resource.PrimaryServer
        };

        private readonly TextListItemModel _primaryServerAddress = new TextListItemModel(31)

        {
            Text = Resources.Resource.Address,

            ValueRegexAction = Functions.IsValidBasicText,

            Hint = Resources.Resource.ServerAddressHint
        };

        /// <summary>
        /// Assigned in the constructor rather than by a field initializer because it needs
        /// `_messenger`, an instance member, which a C# field initializer cannot reference.
        /// </summary>
        private readonly TextNumericPortListItemModel _primaryServerPortNumber;


        /// <summary>
        /// Checkbox that enables the backup server. Its ChangeStateAction (see AddActions) shows or
        /// hides every backup-related item and sets BackupServer.IsActive on the channel.
        /// </summary>
        private readonly CheckableListItemModel _backupServerGroup =
            new CheckableListItemModel

            {
                Text = Resources.Resource.BackupServer
            };


        /// <summary>
        /// Hidden by default and shown only while the backup-server checkbox is ticked.
        /// </summary>
        private readonly TextListItemModel _backupServerAddress = new TextListItemModel(31)

        {
            Text = Resources.Resource.Address,

            IsVisible = false,

            ValueRegexAction = Functions.IsValidBasicText,

            Hint = Resources.Resource.ServerAddressHint
        };

        private readonly TextNumericPortListItemModel _backupServerPortNumber;


        /// <summary>
        /// When checked, the network name and password are hidden (see AddActions), because WPS
        /// pairing does not use them.
        /// </summary>
        private readonly CheckableListItemModel _networkParameterUseWps =
            new CheckableListItemModel

            {
                Text = Resources.Resource.UseWps
            };


        /// <summary>
        /// Created in the constructor for the same reason as the port fields: it needs
        /// `_messenger`.
        /// </summary>
        private readonly PasswordTextListItemModel _networkParameterWifiPassword;

        private readonly TextListItemModel _networkParameterWiFiNetworkName = new TextListItemModel(31)

        {
            Text = Resources.Resource.NetworkName,

            IsVisible = true,

            Hint = Resources.Resource.NetworkNameHint
        };

        /// <summary>
        /// Offers exactly two choices. Choosing DHCP hides the five manual address fields below,
        /// and UpdateContext then writes empty strings for them.
        /// </summary>
        private readonly ComboBoxListItemModel _networkParameterIP =
            new ComboBoxListItemModel

            {
                Text = Resources.Resource.Ip,

                ComboBoxItems = new List<object> { IpType.Static, IpType.DHCP }
            };

        /// <summary>
        /// Only this IP field has a format check attached and is included in Validate; mask,
        /// gateway and DNS entries are written unchecked.
        /// </summary>
        private readonly TextListItemModel _networkParameterAddress = new TextListItemModel(15)

        {
            Text = Resources.Resource.AddressIP,

            IsVisible = false,

            ValueRegexAction = Functions.IsValidBasicText,

            Hint = Resources.Resource.AddressIPHint
        };


        private readonly TextListItemModel _networkParameterMask = new TextListItemModel(15)

        {
            Text = Resources.Resource.Mask,

            IsVisible = false,

            Hint = Resources.Resource.MaskHint
        };


        private readonly TextListItemModel _networkParameterGate = new TextListItemModel(15)

        {
            Text = Resources.Resource.Gate,

            IsVisible = false,

            Hint = Resources.Resource.GateHint
        };


        private readonly TextListItemModel _networkParameterDns1 = new TextListItemModel(15)

        {
            Text = Resources.Resource.DNS1,

            IsVisible = false,

            Hint = Resources.Resource.DNS1Hint
        };


        private readonly TextListItemModel _networkParameterDns2 = new TextListItemModel(15)

        {
            Text = Resources.Resource.DNS2,

            IsVisible = false,

            Hint = Resources.Resource.DNS2Hint
        };


        /// <summary>
        /// Either one of the preset periods or a custom value in seconds. The custom range is 20 to
        /// 259200 s, which is 72 hours.
        /// </summary>
        private readonly ComboBoxTimeItemModel _testEventsPeriod =
            new ComboBoxTimeItemModel

            {
                Text = Resources.Resource.TestEventsPeriod,

                ComboBoxItems = TimeElementFactory.DualPathConnectivityTestPeriodBackupChannel.Cast<object>()
                    .ToList(),

                CustomValueSelector = new NumericListItemModel

                {
                    Text = Resources.Resource.TestEventsPeriod,

                    Min = 20,

                    Max = 259200,

                    Sufix = Resources.Resource.UnitSecondSufix
                },

                CustomValueType = TimeValue.TimeType.SEC
            };


        private readonly HeaderListItemModel _connectionPrimaryServerGroup = new HeaderListItemModel

        {
            Text = Resources.Resource.PrimaryServer
        };


        /// <summary>
        /// Custom values are limited to 70..1275 s; the presets come from the same list as the
        /// backup-server interval.
        /// </summary>
        private readonly ComboBoxTimeItemModel _primaryIntervalBetweenSubsequentConnectionAttempts =
            new ComboBoxTimeItemModel

            {
                Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,

                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>()
                    .ToList(),

                CustomValueSelector = new NumericListItemModel

                {
                    Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,

                    Min = 70,

                    Max = 1275,

                    Sufix = Resources.Resource.UnitSecondSufix
                },

                CustomValueType = TimeValue.TimeType.SEC
            };

        /// <summary>
        /// Shown only when a backup server is enabled, since switching servers makes no sense
        /// without one. Its visibility is set by the backup-server callback.
        /// </summary>
        private readonly SliderListItemModel _primaryNumberOfConnectionAttempts = new SliderListItemModel

        {
            Text = Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToBackupServer,

            Min = 1,

            Max = 100
        };


        private readonly CheckableListItemModel _primaryAlwaysTryToConnectToPrimaryServer =
            new CheckableListItemModel

            {
                Text = Resources.Resource.AlwaysTryToConnectToPrimaryServerAtFirst
            };


        /// <summary>
        /// Connection settings for the backup server, hidden until the backup-server checkbox is
        /// ticked.
        /// </summary>
        private readonly HeaderListItemModel _connectionBackupServerGroup = new HeaderListItemModel

        {
            Text = Resources.Resource.BackupServer,

            IsVisible = false
        };


        /// <summary>
        /// Same presets and 70..1275 s custom range as the primary interval. A stored zero is shown
        /// as a fixed preset (see Initialize).
        /// </summary>
        private readonly ComboBoxTimeItemModel _backupIntervalBetweenSubsequentConnectionAttempts =
            new ComboBoxTimeItemModel

            {
                Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,

                ComboBoxItems = TimeElementFactory.SubsequentConnectionsIntervalEthernetElements.Cast<object>()
                    .ToList(),

                IsVisible = false,

                CustomValueSelector = new NumericListItemModel

                {
                    Text = Resources.Resource.IntervalBetweenSubsequentConnectionAttempts,

                    Min = 70,

                    Max = 1275,

                    Sufix = Resources.Resource.UnitSecondSufix
                },

                CustomValueType = TimeValue.TimeType.SEC
            };

        /// <summary>
        /// Hidden by default. Initialize replaces a stored zero with the parameter's Default before
        /// it reaches this slider.
        /// </summary>
        private readonly SliderListItemModel _backupNumberOfConnectionAttempts = new SliderListItemModel

        {
            Text = Resources.Resource.NumberOfConnectionAttemptsBeforeSwitchingToPrimaryServer,

            Min = 1,

            Max = 100,

            IsVisible = false
        };


        /// <summary>
        /// Custom range is 15..86400 s (24 hours). A stored zero selects a fixed preset instead of
        /// loading a custom value (see Initialize).
        /// </summary>
        private readonly ComboBoxTimeItemModel _backupDisconnectAfter = new ComboBoxTimeItemModel

        {
            Text = Resources.Resource.DisconnectAfter,

            ComboBoxItems =
                TimeElementFactory.BackupServerDisconnectTimeElements.Cast<object>().ToList(),

            IsVisible = false,

            CustomValueSelector = new NumericListItemModel

            {
                Text = Resources.Resource.DisconnectAfter,

                Min = 15,

                Max = 86400,

                Sufix = Resources.Resource.UnitSecondSufix
            },

            CustomValueType = TimeValue.TimeType.SEC
        };


        /// <summary>
        /// Watchdog switch whose children are the reset time and the device-reset option.
        /// WatchdogAssistant loads all three and packs them back into watchdog parameters.
        /// </summary>
        private readonly CheckableListItemModel _isWatchdog = new CheckableListItemModel

        {
            Text = Resources.Resource.MonitorEventState__StateGeneral__WIFI_WATCHDOG
        };


        /// <summary>
        /// Unlike the other time pickers it works in minutes and has no custom-value selector, so
        /// only the preset elements can be chosen.
        /// </summary>
        private readonly ComboBoxTimeItemModel _resetAfterTime = new ComboBoxTimeItemModel

        {
            Text = Resources.Resource.AfterTime,

            ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),

            CustomValueType = TimeValue.TimeType.MIN
        };


        private readonly CheckableListItemModel _resetDevice = new CheckableListItemModel

        {
            Text = Resources.Resource.DeviceReset
        };

        /// <summary>
        /// Gates Search, Validate and UpdateContext. While it is false those handlers return at
        /// once and this page contributes nothing; it is set by other code through the public
        /// setter.
        /// </summary>
        public bool IsShown { get; set; }

        /// <summary>
        /// Used by ClearChannelFromMap to decide whether a clear request applies to this page.
        /// </summary>
        public ChannelType ChannelType => ChannelType.Wifi;

        private readonly IMemoryMapService _memoryMapService;

        private readonly IDataContext _context;


        /// <summary>
        /// Starts as a fresh WifiChannel so the edit callbacks have an object to write to before
        /// any device is bound. ViewAppearing and UpdateContext replace it with the device's Wi-Fi
        /// monitoring channel.
        /// </summary>
        private WifiChannel _channel;

        /// <summary>
        /// The order matters: items must exist before InitializeGroups nests them and before
        /// AddActions attaches callbacks. Subscriptions come last so no message reaches a
        /// half-built page.
        /// </summary>
        public WifiViewModel(IMemoryMapService memoryMapService, IDataContext context)

        {
            _memoryMapService = memoryMapService;

            _context = context;

            Title = Resources.Resource.Wifi;

            _networkParameterWifiPassword = new PasswordTextListItemModel(63, _messenger)

            {
                Text = Resources.Resource.Password,

                IsVisible = true,

                CanPeek = true,

                IsNumericOnly = false,

                Hint = Resources.Resource.EnterPassword
            };

            _primaryServerPortNumber = new TextNumericPortListItemModel(5, _messenger)

            {
                Text = Resources.Resource.Port,

                ValueRegexAction = Functions.IsValidPort,

                Hint = Resources.Resource.PortNumberHint
            };

            _backupServerPortNumber = new TextNumericPortListItemModel(5, _messenger)

            {
                Text = Resources.Resource.Port,

                ValueRegexAction = Functions.IsValidPort,

                Hint = Resources.Resource.PortNumberHint,

                IsVisible = false
            };

            _channel = new WifiChannel();

            InitializeGroups();

            AddActions();

            // MvvmCross messenger subscriptions stay alive only while their token is referenced,
            // so each token is kept in `_subscriptionTokens`.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));

            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));

            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));

            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
        }

        /// <summary>
        /// Collects matches from all four sections into one result group headed by the page title,
        /// then appends that group to the message's shared result list.
        /// </summary>
        private void Search(SearchMessage message)

        {
            if (!IsShown) return;

            var searchGroup = new SearchedElementsGroup { Header = Title };

            SearchAssistant.AddGroup(this, _networkParametersGroup, searchGroup, message.SearchText);

            SearchAssistant.AddGroup(this, _serversGroup, searchGroup, message.SearchText);

            SearchAssistant.AddGroup(this, _connectionGroup, searchGroup, message.SearchText);

            SearchAssistant.AddGroup(this, _communicationStabilityGroup, searchGroup, message.SearchText);

            message.SearchElementsGroups.Add(searchGroup);
        }

        /// <summary>
        /// Rebinds `_channel` to the device's Wi-Fi monitoring channel, so later edits change the
        /// live channel. SingleOrDefault returns null when there is none and throws when there are
        /// two or more.
        /// </summary>
        public override void ViewAppearing()

        {
            _channel = (WifiChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e =>

                e.Type == ChannelType.Wifi);
        }

        /// <summary>
        /// Checks five fields: both server addresses, both ports and the static IP address. Each
        /// failure is labelled with a path such as "Wifi -&gt; Primary server" so the user can find
        /// the field.
        /// </summary>
        private void Validate(ValidateMessage message)

        {
            if (!IsShown) return;

            ValidatorAssistant.AddIfWrong(message, _primaryServerAddress,
                Resources.Resource.Wifi + " -> " + Resources.Resource.PrimaryServer, this);

            ValidatorAssistant.AddIfWrong(message, _primaryServerPortNumber,
                Resources.Resource.Wifi + " -> " + Resources.Resource.PrimaryServer, this);

            ValidatorAssistant.AddIfWrong(message, _backupServerAddress,
                Resources.Resource.Wifi + " -> " + Resources.Resource.BackupServer, this);

            ValidatorAssistant.AddIfWrong(message, _backupServerPortNumber,
                Resources.Resource.Wifi + " -> " + Resources.Resource.BackupServer, this);

            ValidatorAssistant.AddIfWrong(message, _networkParameterAddress,
                Resources.Resource.Wifi + " -> " + Resources.Resource.NetworkParameters, this);
        }

        /// <summary>
        /// Builds the item tree: leaf fields become Items of headers, checkboxes or the IP combo
        /// box, and those become Items of the four top-level sections. It never touches values or
        /// visibility.
        /// </summary>
        private void InitializeGroups()
        {
            _primaryServerGroup.Items = new List<ListItemModel> { _primaryServerAddress, _primaryServerPortNumber };

            _backupServerGroup.Items = new List<ListItemModel> { _backupServerAddress, _backupServerPortNumber };


            _networkParameterIP.Items = new List<ListItemModel>

            {
                _networkParameterAddress,

                _networkParameterMask,

                _networkParameterGate,

                _networkParameterDns1,

                _networkParameterDns2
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

                _backupDisconnectAfter
            };


            NetworkParametersGroup.Items = new List<ListItemModel>

            {
                _networkParameterUseWps,

                _networkParameterWiFiNetworkName,

                _networkParameterWifiPassword,

                _networkParameterIP
            };

            ServersGroup.Items = new List<ListItemModel> { _primaryServerGroup, _backupServerGroup };

            ConnectionGroup.Items = new List<ListItemModel>

            {
                _testEventsPeriod,

                _connectionPrimaryServerGroup,

                _connectionBackupServerGroup
            };

            _isWatchdog.Items = new List<ListItemModel>

            {
                _resetAfterTime,

                _resetDevice
            };

            CommunicationStabilityGroup.Items = new List<ListItemModel> { _isWatchdog };
        }

        private void AddActions()
        {
            // Network name and password are visible exactly when WPS is off.
            _networkParameterUseWps.ChangeStateAction = () =>

            {
                _networkParameterWiFiNetworkName.IsVisible = !_networkParameterUseWps.Checked;

                _networkParameterWifiPassword.IsVisible = !_networkParameterUseWps.Checked;
            };

            // Casts SelectedItem to IpType, so it assumes an IP type has been selected. Initialize
            // sets one before the end of loading.
            _networkParameterIP.ChangeStateAction = () =>

            {
                var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);

                _networkParameterAddress.IsVisible = !isDhcp;

                _networkParameterMask.IsVisible = !isDhcp;

                _networkParameterGate.IsVisible = !isDhcp;

                _networkParameterDns1.IsVisible = !isDhcp;

                _networkParameterDns2.IsVisible = !isDhcp;
            };

            // Both the visible state and the channel's IsActive follow the checkbox. The same
            // action is called at the end of Initialize so loaded data and visibility agree.
            _backupServerGroup.ChangeStateAction = () =>

            {
                var b = _backupServerGroup.Checked;
                _channel.BackupServer.IsActive = b;

                _primaryNumberOfConnectionAttempts.IsVisible = b;

                _primaryAlwaysTryToConnectToPrimaryServer.IsVisible = b;

                _backupServerAddress.IsVisible = b;

                _backupServerPortNumber.IsVisible = b;

                _connectionBackupServerGroup.IsVisible = b;

                _backupIntervalBetweenSubsequentConnectionAttempts.IsVisible = b;

                _backupNumberOfConnectionAttempts.IsVisible = b;

                _backupDisconnectAfter.IsVisible = b;
            };
            // Server address and port edits go into the live channel at once. They reach the
            // device configuration only when UpdateContext runs.
            _primaryServerAddress.ChangeStateAction = () =>

            {
                _channel.PrimaryServer.Address = _primaryServerAddress.Value;
            };

            _primaryServerPortNumber.ChangeStateAction = () =>
            {
                _channel.PrimaryServer.Port = _primaryServerPortNumber.Value;
            };

            _backupServerAddress.ChangeStateAction = () =>
            {
                _channel.BackupServer.Address = _backupServerAddress.Value;
            };

            _backupServerPortNumber.ChangeStateAction = () =>
            {
                _channel.BackupServer.Port = _backupServerPortNumber.Value;
            };
        }

        /// <summary>
        /// Reads from `_context.CurrentContext.Config`, not from the message, and fills every item.
        /// Several stored values are normalised on the way in, as noted below.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)

        {
            var config = _context.CurrentContext.Config;

            var wifiOption = _memoryMapService.GetParam<CpxGlobalOptions>(config);


            var wifiNetworkName = _memoryMapService.GetParam<CpxNetworkParameterWifiName>(config);

            _networkParameterWiFiNetworkName.Value = wifiNetworkName.Value;

            var wifiPassword = _memoryMapService.GetParam<CpxNetworkParameterWifiPassword>(config);

            _networkParameterWifiPassword.Value = wifiPassword.Value;

            _networkParameterUseWps.Checked = wifiOption.WiFiWpsEnable;

            var primaryServerAddress = _memoryMapService.GetParam<CpxWiFiPrimaryServerAddress>(config);

            _primaryServerAddress.Value = primaryServerAddress.Value;

            var primaryServerPortNumber = _memoryMapService.GetParam<CpxWiFiPrimaryServerPortNumber>(config);

            // The port is normalised through a long parse, so "00080" shows as "80" and a
            // non-numeric or empty value shows as an empty field.
            _primaryServerPortNumber.Value = long.TryParse(primaryServerPortNumber.Value, out var portNumber)

                ? portNumber.ToString()

                : string.Empty;


            var backupServerAddress =
                _memoryMapService.GetParam<CpxWiFiBackupServerAddress>(config);

            // The backup address is trimmed, so an address of only spaces counts as empty and
            // leaves the backup server disabled below.
            var backupServerAddressStr =

                backupServerAddress.Value.Trim();

            _backupServerAddress.Value = backupServerAddressStr;

            var backupServerPortNumber =

                _memoryMapService.GetParam<CpxWiFiBackupServerPortNumber>(config);

            _backupServerPortNumber.Value =

                long.TryParse(backupServerPortNumber.Value, out var backupPortNumber)

                    ? backupPortNumber.ToString()

                    : string.Empty;

            // The backup server is considered enabled exactly when a non-empty address is stored.
            // ClearChannelFromMap relies on this by blanking the address.
            _backupServerGroup.Checked = !string.IsNullOrEmpty(backupServerAddressStr);

            var address =

                _memoryMapService.GetParam<CpxWiFiNetworkParametersAddress>(config);

            _networkParameterAddress.Value = address.Value;

            var mask =

                _memoryMapService.GetParam<CpxWiFiNetworkParametersMask>(config);

            _networkParameterMask.Value = mask.Value;

            var gate =

                _memoryMapService.GetParam<CpxWiFiNetworkParametersGate>(config);

            _networkParameterGate.Value = gate.Value;

            var dns1 =

                _memoryMapService.GetParam<CpxWiFiNetworkParametersDns1>(config);

            _networkParameterDns1.Value = dns1.Value;

            var dns2 =

                _memoryMapService.GetParam<CpxWiFiNetworkParametersDns2>(config);

            _networkParameterDns2.Value = dns2.Value;

            // The IP mode is not stored as its own parameter; IpUtils derives it from the stored
            // address. It is set after all five fields are filled.
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(address.Value);


            var testPeriod = _memoryMapService.GetParam<CpxWiFiTestPeriod>(config);

            // Stored times are converted to seconds before loading, because every time picker here
            // except the watchdog one uses seconds as its custom unit.
            var testPeriodInSec = Converters.TenMilisecondsToSeconds(testPeriod.Value);


            _testEventsPeriod.LoadValueFrom(testPeriodInSec);

            var intervalPrimary =

                _memoryMapService.GetParam<CpxWiFiPrimaryServerInterval>(config);

            var intervalPrimaryInSec = Converters.TenMilisecondsToSeconds(intervalPrimary.Value);

            _primaryIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(intervalPrimaryInSec);

            var attemptsPrimary =

                _memoryMapService.GetParam<CpxWiFiPrimaryServerNumberOfConnectionAttempts>(config);

            _primaryNumberOfConnectionAttempts.Value = attemptsPrimary.Value;

            _primaryAlwaysTryToConnectToPrimaryServer.Checked = !wifiOption.IsNotConnectPrimaryServerFirstWifi;

            var intervalBackup =

                _memoryMapService.GetParam<CpxWiFiBackupServerInterval>(config);

            var intervalBackupInSec = Converters.TenMilisecondsToSeconds(intervalBackup.Value);

            // A stored zero interval cannot be loaded as a custom value inside the 70..1275 s
            // range, so a fixed preset element is selected instead.
            if (intervalBackupInSec == 0)

            {
                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedItem = (TimeElement)1000023;
            }
            else
            {
                _backupIntervalBetweenSubsequentConnectionAttempts.LoadValueFrom(
                    TimeValue.TimeType.SEC,
                    intervalBackupInSec);
            }

            var attemptsBackup =

                _memoryMapService.GetParam<CpxWiFiBackupServerNumberOfConnectionAttempts>(config);

            // A stored zero means the attempt count was never set, so the parameter's Default is
            // shown; the slider itself accepts only 1..100.
            _backupNumberOfConnectionAttempts.Value = attemptsBackup.Value == 0

                ? CpxWiFiBackupServerNumberOfConnectionAttempts.Default

                : attemptsBackup.Value;

            var disconnect =

                _memoryMapService.GetParam<CpxWiFiBackupServerDisconnectAfterTime>(config);

            var disconnectInSec = Converters.TenMilisecondsToSeconds(disconnect.Value);

            // As with the backup interval, a stored zero selects a fixed preset element rather
            // than a custom value of 0 s.
            if (disconnectInSec == 0)

            {
                _backupDisconnectAfter.SelectedItem = (TimeElement)(-254);
            }
            else
            {
                _backupDisconnectAfter.LoadValueFrom(disconnectInSec);
            }

            var watchdogParams = _memoryMapService.GetParam<CpxWatchdogSettingsParam>(config,
                GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams.WatchdogType.Wifi);

            WatchdogAssistant.SetWatchdogControls(_isWatchdog, _resetAfterTime, _resetDevice, watchdogParams);

            // Run explicitly after Checked was set so the backup items' visibility and
            // BackupServer.IsActive match the loaded address. At this point `_channel` may still
            // be the placeholder object if the view has not appeared.
            _backupServerGroup.ChangeStateAction();
        }

        /// <summary>
        /// Writes the page back into `device.Config`. With `validates` true, each of the five
        /// validated fields is skipped if it fails, so the previous stored value stays. With false,
        /// every field is written as it stands.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)

        {
            if (!IsShown) return;

            _channel = (WifiChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e =>

                e.Type == ChannelType.Wifi);

            var config = device.Config;

            // The global options are read first, changed in two places below (WPS and
            // primary-first) and written back only at the end. Both changes must happen before
            // that final write.
            var wifiOption = _memoryMapService.GetParam<CpxGlobalOptions>(config);

            if (!validates || ValidatorAssistant.FieldValidates(_primaryServerAddress))

            {
                _memoryMapService.SetParam<CpxWiFiPrimaryServerAddress>(config, _primaryServerAddress.Value);

                _channel.PrimaryServer.Address = _primaryServerAddress.Value;
            }

            if (!validates || ValidatorAssistant.FieldValidates(_primaryServerPortNumber))

            {
                // An empty port is stored as an empty string; otherwise it goes through
                // long.Parse, so "0443" is stored as "443".
                _memoryMapService.SetParam<CpxWiFiPrimaryServerPortNumber>(config,

                    string.IsNullOrEmpty(_primaryServerPortNumber.Value)

                        ? ""

                        : long.Parse(_primaryServerPortNumber.Value).ToString());

                _channel.PrimaryServer.Port = _primaryServerPortNumber.Value;
            }

            // Written regardless of validation, so enabling or disabling the backup server always
            // reaches the channel.
            _channel.BackupServer.IsActive = _backupServerGroup.Checked;

            if (!validates || ValidatorAssistant.FieldValidates(_backupServerAddress))

            {
                _memoryMapService.SetParam<CpxWiFiBackupServerAddress>(config, _backupServerAddress.Value);

                _channel.BackupServer.Address = _backupServerAddress.Value;
            }

            if (!validates || ValidatorAssistant.FieldValidates(_backupServerPortNumber))

            {
                _memoryMapService.SetParam<CpxWiFiBackupServerPortNumber>(config,

                    string.IsNullOrEmpty(_backupServerPortNumber.Value)

                        ? ""

                        : long.Parse(_backupServerPortNumber.Value).ToString());

                _channel.BackupServer.Port = _backupServerPortNumber.Value;
            }

            // In DHCP mode all five address fields are stored as empty strings whatever the hidden
            // fields hold. This empty address is what Initialize later reads back as DHCP.
            var isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);

            if (!validates || ValidatorAssistant.FieldValidates(_networkParameterAddress))
                _memoryMapService.SetParam<CpxWiFiNetworkParametersAddress>(config, isDhcp
                    ? ""
                    : _networkParameterAddress.Value);

            _memoryMapService.SetParam<CpxWiFiNetworkParametersMask>(config, isDhcp ? "" : _networkParameterMask.Value);

            _memoryMapService.SetParam<CpxWiFiNetworkParametersGate>(config, isDhcp ? "" : _networkParameterGate.Value);

            _memoryMapService.SetParam<CpxWiFiNetworkParametersDns1>(config, isDhcp ? "" : _networkParameterDns1.Value);

            _memoryMapService.SetParam<CpxWiFiNetworkParametersDns2>(config, isDhcp ? "" : _networkParameterDns2.Value);

            wifiOption.WiFiWpsEnable = _networkParameterUseWps.Checked;

            _memoryMapService.SetParam<CpxNetworkParameterWifiName>(config, _networkParameterWiFiNetworkName.Value);

            _memoryMapService.SetParam<CpxNetworkParameterWifiPassword>(config, _networkParameterWifiPassword.Value);


            // Time pickers return their value in seconds (the custom unit), which is converted
            // back to the stored unit and cast to uint before writing.
            var testPeriodInSec = _testEventsPeriod.SelectedValueInCustomValueType.Value;

            _memoryMapService.SetParam<CpxWiFiTestPeriod>(config,
                (uint)(Converters.SecondsToTenMiliseconds(testPeriodInSec)));

            var intervalPrimaryInSec =

                _primaryIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;

            _memoryMapService.SetParam<CpxWiFiPrimaryServerInterval>(config,
                (uint)(Converters.SecondsToTenMiliseconds(intervalPrimaryInSec)));

            _memoryMapService.SetParam<CpxWiFiPrimaryServerNumberOfConnectionAttempts>(config,
                (uint)(_primaryNumberOfConnectionAttempts.Value));

            wifiOption.IsNotConnectPrimaryServerFirstWifi = !_primaryAlwaysTryToConnectToPrimaryServer.Checked;

            var intervalBackupInSec =

                _backupIntervalBetweenSubsequentConnectionAttempts.SelectedValueInCustomValueType.Value;

            _memoryMapService.SetParam<CpxWiFiBackupServerInterval>(config,
                (uint)(Converters.SecondsToTenMiliseconds(intervalBackupInSec)));

            _memoryMapService.SetParam<CpxWiFiBackupServerNumberOfConnectionAttempts>(config,

                (uint)_backupNumberOfConnectionAttempts.Value);

            var disconnectInSec = _backupDisconnectAfter.SelectedValueInCustomValueType.Value;

            _memoryMapService.SetParam<CpxWiFiBackupServerDisconnectAfterTime>(config,
                (uint)(Converters.SecondsToTenMiliseconds(disconnectInSec)));

            // WatchdogAssistant packs the watchdog checkbox, reset time and reset option into one
            // Wi-Fi watchdog parameter set, which is written with the generic SetParam.
            var watchdogParams = WatchdogAssistant
                .GetWatchdogParams<CpxWatchdogSettingsParam, CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>(
                    GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams.WatchdogType.Wifi, _isWatchdog,
                    _resetAfterTime, _resetDevice);

            _memoryMapService.SetParam(config, watchdogParams);

            _memoryMapService.SetParam(config, wifiOption);

            _logger.Info($@"{this} updated context");
        }

        /// <summary>
        /// Acts only when the message lists the Wi-Fi channel; a null list yields null from `?.`,
        /// which fails the `== true` test, so nothing is cleared.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true) ClearChannelFromMap(message.Device);
        }

        /// <summary>
        /// Sets the Wi-Fi priority to 0 and blanks both server addresses and ports. Network, timing
        /// and watchdog settings stay as they were. The blank backup address also reads as "backup
        /// disabled" on the next Initialize.
        /// </summary>
        private void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<CpxWifiPriority>(device.Config, 0);
            _memoryMapService.SetParam<CpxWiFiPrimaryServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxWiFiPrimaryServerPortNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxWiFiBackupServerAddress>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxWiFiBackupServerPortNumber>(device.Config, string.Empty);
        }
    }
}
