/*
 * Loads, edits, validates and writes back the transmitter's settings: access codes, SIM PINs,
 * locks, power and GSM stability options, SmartConnect and the monitoring station protocol with
 * its key and CID account. The constructor builds every list item, nests them into group trees
 * trimmed to the device's supported features, and wires their change actions. Messenger messages
 * then drive the rest: a new configuration triggers Initialize to read the memory map, and
 * validate and search requests are answered from the same items. UpdateContext is the reverse path
 * and writes item values into a device's memory map through IMemoryMapService. The _initializing
 * flag and the static SummaryHelper flags are state shared between loading and the change actions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.CustomParams;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Binds three group trees, plus SmartConnect, to the settings screen; the group properties
    /// hold the roots and each checkable item's Items holds the children shown under it.
    /// </summary>
    public class TransmitterSettingsViewModel : BaseViewModel, IContextUpdater, IViewModelWithAdvancedScope
    {
        /// <summary>
        /// Length limit for the custom SIA DC-09 key in hex characters; GetEncryptionKey passes
        /// half of it, 16, as the UTF-8 limit because two hex digits make one byte.
        /// </summary>
        private readonly int _siaEncryptionKeyMaxLength;
        /// <summary>
        /// Key written for SIA DC-09 when no custom key is entered; a loaded key equal to it is
        /// shown as the None choice.
        /// </summary>
        protected readonly string DefaultSiaDc09Key;
        /// <summary>
        /// Key written whenever the protocol is ValnotecOsm, both by UpdateContext and by the
        /// protocol action when the user switches protocol.
        /// </summary>
        protected readonly string DefaultOsmKey;
        private GroupListItemModel _accessAndAuthorizationGroup;
        private bool _isInstallerMode;
        private bool _isExpanded;
        /// <summary>
        /// Two-choice combo, None or Custom; picking Custom opens the key dialog through its change
        /// action, and the chosen text is kept in EncryptionKeyValueSiaDc09.
        /// </summary>
        protected readonly ComboBoxListItemModel _siaDcEncryptionKey;
        private readonly PasswordTextListItemModel _simCard1Pin;
        private readonly PasswordTextListItemModel _serviceCode;
        private readonly PasswordTextListItemModel _intallerCode;
        private readonly PasswordTextListItemModel _userCode;
        private readonly PasswordTextListItemModel _monitorCode;
        private readonly PasswordTextListItemModel _firmwareCode;
        private readonly CheckableListItemModel _useMonitorCode;
        private readonly CheckableListItemModel _useFirmwareCode;
        private GroupListItemModel _locksGroup;
        private readonly CheckableListItemModel _isDefaultsRestoralLock;
        private readonly CheckableListItemModel _isCommunicationParametersLock;
        private readonly CheckableListItemModel _embeddedWWWServer;
        private readonly CheckableListItemModel _temporarilyBlockAccess;
        private GroupListItemModel _communicationStabilityGroup;
        private readonly HexTextListItemModel _cidAccountNumber;
        /// <summary>
        /// Custom SIA DC-09 key held between the dialog and UpdateContext; a blank value makes
        /// UpdateContext write DefaultSiaDc09Key instead.
        /// </summary>
        protected string EncryptionKeyValueSiaDc09;
        private readonly ComboBoxTimeItemModel _reportPowerFailureLongerThan;
        private readonly CheckableListItemModel _isSleepWhenBatteryVoltageLessThan;
        private readonly SliderFloatingListItemModel _sleepWhenBatteryVoltageLessThan;
        private readonly SliderFloatingListItemModel _sleepWhenLowDcVoltage;
        private readonly CheckableListItemModel _isGsmWatchdog;
        private readonly ComboBoxTimeItemModel _gsmReactAfterInactivityTime;
        private readonly CheckableListItemModel _gsmResetDevice;
        /// <summary>
        /// Supported-feature flags of the current device; many members dereference it without a
        /// null check, so Initialize must assign it before Validate or UpdateContext run.
        /// </summary>
        private DeviceSupportedProperties _support;
        private readonly PasswordTextListItemModel _simCard2Pin;
        private readonly CheckableListItemModel _isDualSim;
        private readonly CheckableListItemModel _isTestInactiveSimCard;
        private readonly SliderListItemModel _testInactiveSimCardEveryPeriod;
        private readonly CheckableListItemModel _enableNonVolatileEvents;
        private GroupListItemModel _smartConnectGroup;
        private readonly CheckableListItemModel _smartConnectEnabled;
        private readonly ComboBoxListItemModel _smartConnectModel;
        private GroupListItemModel _communicationWithMonitoringStationGroup;
        private readonly ComboBoxListItemModel _protocolType;
        private readonly LabelListItemModel _reportingFormatModel;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        /// <summary>
        /// Set for the whole of Initialize so that the protocol and key change actions, fired while
        /// loaded values are assigned, neither reset the stored key nor open the key dialog.
        /// </summary>
        private bool _initializing;

        /// <summary>
        /// Also used as the header of the group this view model adds to search results.
        /// </summary>
        public override string Title => Resource.CommunicatorSettings;

        public GroupListItemModel AccessAndAuthorizationGroup
        {
            get => _accessAndAuthorizationGroup;
            set => SetProperty(ref _accessAndAuthorizationGroup, value);
        }

        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set
            {
                // The three visibility flags below read IsInstallerMode, so bindings are told to
                // re-read them whenever it changes.
                SetProperty(ref _isInstallerMode, value);
                RaisePropertyChanged(() => ShouldDisplayLocks);
                RaisePropertyChanged(() => ShouldDisplayAccess);
                RaisePropertyChanged(() => ShouldDisplayCommunicationWithMonitoringStation);
            }
        }

        public bool IsExpanded
        {
            get => _isExpanded;
            set => SetProperty(ref _isExpanded, value);
        }

        public GroupListItemModel LocksGroup
        {
            get => _locksGroup;
            set => SetProperty(ref _locksGroup, value);
        }

        public GroupListItemModel CommunicationStabilityGroup
        {
            get => _communicationStabilityGroup;
            set => SetProperty(ref _communicationStabilityGroup, value);
        }

        public bool IsUpdating { get; set; }

        /// <summary>
        /// A null Support or an empty lock list both give false; installer mode hides the locks
        /// even when the device supports some.
        /// </summary>
        public bool ShouldDisplayLocks => Support?.Locks?.Any() == true && !IsInstallerMode;

        /// <summary>
        /// Outside installer mode the access group always shows; in installer mode it shows only if
        /// the device has a user code, which matches Initialize cutting the group down to the user
        /// code.
        /// </summary>
        public bool ShouldDisplayAccess => Support?.UserCode == true || !IsInstallerMode;

        public bool ShouldDisplaySmartConnect => Support?.SmartConnect == true;

        /// <summary>
        /// Shown only when the device supports SIA DC-09 and the session is not in installer mode.
        /// </summary>
        public bool ShouldDisplayCommunicationWithMonitoringStation => Support?.SiaIpDc09 == true && !IsInstallerMode;

        public DeviceSupportedProperties Support
        {
            get => _support;
            set
            {
                // Raises change notices for the flags that bindings re-read after a new feature
                // set arrives; Initialize assigns Support before any step that reads it.
                SetProperty(ref _support, value);
                RaisePropertyChanged(() => ShouldDisplayLocks);
                RaisePropertyChanged(() => ShouldDisplaySmartConnect);
                RaisePropertyChanged(() => ShouldDisplayCommunicationWithMonitoringStation);
            }
        }

        public GroupListItemModel SmartConnectGroup
        {
            get => _smartConnectGroup;
            set => SetProperty(ref _smartConnectGroup, value);
        }

        public GroupListItemModel CommunicationWithMonitoringStationGroup
        {
            get => _communicationWithMonitoringStationGroup;
            set => SetProperty(ref _communicationWithMonitoringStationGroup, value);
        }

        /// <summary>
        /// Builds every item first, then nests and trims them, then wires actions, then subscribes;
        /// _context must be set before InitializeGroups and AddActions because both read supported
        /// features from it.
        /// </summary>
        public TransmitterSettingsViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _siaEncryptionKeyMaxLength = 32;
            DefaultSiaDc09Key = string.Empty;
            DefaultOsmKey = "000102030405060708090A0B0C0D0E0F101112131415161718191A1B1C1D1E1";
            _accessAndAuthorizationGroup = new GroupListItemModel {Text = Resource.AccessAndAuthorization};
            // ExtraData marks this combo for the view; the item list here is what the change
            // action compares against Resource.Custom.
            _siaDcEncryptionKey = new ComboBoxListItemModel()
            {
                Text = Resource.EncryptionKey,
                ComboBoxItems = new List<object>()
                {
                    Resource.None,
                    Resource.Custom,
                },
	            ExtraData = "ENCRYPTION",
			};
            _useMonitorCode = new CheckableListItemModel {Text = Resource.DeviceStateDisplayment};
            _useFirmwareCode = new CheckableListItemModel {Text = Resource.FirmwareVersionChange};
            _locksGroup = new GroupListItemModel {Text = Resource.Locks};
            _isDefaultsRestoralLock = new CheckableListItemModel {Text = Resource.DefaultsRestoral};
            _isCommunicationParametersLock = new CheckableListItemModel {Text = Resource.CommunicationParameters};
            _embeddedWWWServer = new CheckableListItemModel {Text = Resource.WWWServer};
            _temporarilyBlockAccess = new CheckableListItemModel {Text = Resource.TemporarilyBlockAccessAfterThreeFailedAuthorizationAttempts};
            _communicationStabilityGroup = new GroupListItemModel {Text = Resource.PowerSupplyAndCommunicationStability};
            // Hidden until the protocol action finds SIA DC-09 selected; its input is restricted
            // to hex characters by ValueRegexAction.
            _cidAccountNumber = new HexTextListItemModel(4)
            {
                Text = Resource.CidAccountNumber,
                Value = string.Empty,
                Hint = Resource.EnterAccountNumber,
                ValueRegexAction = Functions.IsOnlyHexCharacters,
                IsVisible = false
            };
            EncryptionKeyValueSiaDc09 = string.Empty;
            // Preset times for the power-failure report delay; CustomValueType SEC makes the
            // selected value read and load in seconds, which Initialize and UpdateContext convert
            // from and to the stored ten-millisecond units.
            _reportPowerFailureLongerThan = new ComboBoxTimeItemModel
            {
                Text = Resource.ReportPowerFailureLongerThan,
                ComboBoxItems = new List<object>
                {
                    TimeElement.INACTIVE,
                    TimeElement.SEC_3,
                    TimeElement.SEC_5,
                    TimeElement.SEC_10,
                    TimeElement.SEC_15,
                    TimeElement.SEC_20,
                    TimeElement.SEC_25,
                    TimeElement.SEC_30,
                    TimeElement.SEC_35,
                    TimeElement.SEC_40,
                    TimeElement.MIN_1,
                    TimeElement.MIN_2,
                    TimeElement.MIN_5,
                    TimeElement.MIN_10,
                    TimeElement.MIN_15,
                    TimeElement.MIN_20,
                    TimeElement.MIN_30,
                    TimeElement.MIN_45,
                    TimeElement.HOUR_1
                },
                CustomValueType = TimeValue.TimeType.SEC
            };
            _isSleepWhenBatteryVoltageLessThan = new CheckableListItemModel {Text = Resource.SleepWhenBatteryVoltage};
            // Volt slider from 8 to 12 in 0.1 steps; the stored value is in thousandths, so 11.5
            // on the slider is stored as 11500.
            _sleepWhenBatteryVoltageLessThan = new SliderFloatingListItemModel
            {
                Text = Resource.LessThan,
                Sufix = Resource.UnitVoltSufix,
                Min = 8,
                Max = 12,
                TickFrequency = .1
            };
            // Volt slider from 8 to 13 in 0.1 steps with no enabling checkbox; Initialize shows 13
            // when the stored value is zero.
            _sleepWhenLowDcVoltage = new SliderFloatingListItemModel
            {
                Text = $"{Resource.LowDcVoltage} {Resource.LessThan.ToLower()}",
                Sufix = Resource.UnitVoltSufix,
                Min = 8,
                Max = 13,
                TickFrequency = .1
            };
            _isGsmWatchdog = new CheckableListItemModel {Text = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG};
            // Watchdog inactivity choices come from the shared factory list, with custom values in
            // minutes.
            _gsmReactAfterInactivityTime = new ComboBoxTimeItemModel
            {
                Text = Resource.AfterTime,
                ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
                CustomValueType = TimeValue.TimeType.MIN,
            };
            _gsmResetDevice = new CheckableListItemModel {Text = Resource.DeviceReset};
            _isDualSim = new CheckableListItemModel {Text = Resource.UseBackupSimCard};
            _isTestInactiveSimCard = new CheckableListItemModel {Text = Resource.TestInactiveSimCard};
            // Hours between tests of the inactive SIM card, 1 to 24; it is nested under the test
            // checkbox, which is nested under the dual-SIM checkbox.
            _testInactiveSimCardEveryPeriod = new SliderListItemModel
            {
                Text = Resource.EveryPeriod,
                Min = 1,
                Max = 24,
                Sufix = Resource.UnitHoursSufix,
                LargeChange = 3,
            };
            _enableNonVolatileEvents = new CheckableListItemModel
            {
                Text = Resource.EnableNonVolatileEventsMonitoring
            };
            _smartConnectGroup = new GroupListItemModel {Text = Resource.SmartConnectKeypadConnection};
            _smartConnectEnabled = new CheckableListItemModel {Text = Resource.Active};
            // Panel models offered for SmartConnect; Initialize falls back to CPM_NOT_CONNECTED
            // when the stored number is not a defined member, and UpdateContext stores the
            // selected member's number.
            _smartConnectModel = new ComboBoxListItemModel
            {
                Text = Resource.SmartConnectPanelModel,
                ComboBoxItems = new List<object>
                {
                    SmartConnectDeviceType.CPM_NOT_CONNECTED,
                    SmartConnectDeviceType.UnipdN34,
                    SmartConnectDeviceType.UnisatMod,
                    SmartConnectDeviceType.Modulo,
                    SmartConnectDeviceType.UnifaksSchuwakowa,
                    SmartConnectDeviceType.Unik,
                    SmartConnectDeviceType.UnikBis,
                    SmartConnectDeviceType.Sigma20,
                    SmartConnectDeviceType.Sigma20R,
                    SmartConnectDeviceType.Sigma18,
                    SmartConnectDeviceType.Sigma18Pt6004f,
                    SmartConnectDeviceType.Sigma20Pt6004f,
                    SmartConnectDeviceType.ApoloSygmux,
                    SmartConnectDeviceType.Vista120EBitWiegand,
                    SmartConnectDeviceType.Vista120ERsid,
                    SmartConnectDeviceType.Vista120EDallas,
                    SmartConnectDeviceType.VistaE140ManchesterBitu,
                    SmartConnectDeviceType.Dgp848RE,
                    SmartConnectDeviceType.CPM_PARADOX_EVO
                }
            };
            _communicationWithMonitoringStationGroup = new GroupListItemModel
            {
                Text = Resource.CommunicationWithAMonitoringStation
            };
            // Both protocols are offered at first; Initialize removes SiaIpDc09 from this list
            // when the device does not support it, leaving ValnotecOsm alone.
            _protocolType = new ComboBoxListItemModel()
            {
                Text = Resource.Protocol,
                ComboBoxItems = new List<object>()
                {
                    MonitoringStationProtocolType.ValnotecOsm,
                    MonitoringStationProtocolType.SiaIpDc09
                },
            };
            // Reporting format label whose visibility the protocol action ties to SIA DC-09 being
            // selected.
            _reportingFormatModel = new LabelListItemModel
            {
                Text = Resource.Cid,
				Header = Resource.Reportingformat,
            };
            _memoryMapService = memoryMapService;
            _context = context;
            // Service, installer, monitor and firmware codes start with the short code rule;
            // UpdateValidationRules swaps in the long rule and its message when all lock
            // conditions hold.
            _serviceCode = new PasswordTextListItemModel(7, _messenger)
            {
                Text = Resource.ServiceCode,
                Hint = Resource.EnterServiceCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            _intallerCode = new PasswordTextListItemModel(7, _messenger)
            {
                Text = Resource.InstallerCode,
                Hint = Resource.EnterInstallerCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            // The user code keeps its digits-only rule, which accepts an empty value, because
            // UpdateValidationRules never changes it.
            _userCode = new PasswordTextListItemModel(31, _messenger)
            {
                Text = Resource.UserCode,
                Hint = Resource.EnterUserCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsOnlyDigitsEmptyable
            };
            _monitorCode = new PasswordTextListItemModel(7, _messenger)
            {
                Text = Resource.DeviceStateCode,
                Hint = Resource.EnterDeviceStateCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            _firmwareCode = new PasswordTextListItemModel(7, _messenger)
            {
                Text = Resource.FirmwareChangeCode,
                Hint = Resource.EnterFirmwareChangeCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            // SIM PINs are limited to 8 characters and have no text rule set here.
            _simCard1Pin = new PasswordTextListItemModel(15, _messenger)
            {
                Text = Resource.SimCardPinTemplate.Replace("{0}", "1"),
                Hint = Resource.EnterSimCardPin,
                CanPeek = true,
                MaxLength = 8,
            };
            _simCard2Pin = new PasswordTextListItemModel(15, _messenger)
            {
                Text = Resource.SimCardPinTemplate.Replace("{0}", "2"),
                Hint = Resource.EnterSimCardPin,
                CanPeek = true,
                MaxLength = 8,
            };

            // Nesting must precede AddActions, whose lambdas read the children lists that
            // InitializeGroups creates.
            InitializeGroups();

            AddActions();

            // Strong references keep the handlers alive for as long as the tokens are held in
            // _subscriptionTokens.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
        }

        /// <summary>
        /// Adds one result group headed by Title, filled by SearchAssistant with the matching items
        /// of the access, locks, stability and monitoring station groups.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchElementsGroup = new SearchedElementsGroup
            {
                Header = Title
            };

            SearchAssistant.AddGroup(this, _accessAndAuthorizationGroup, searchElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _locksGroup, searchElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _communicationStabilityGroup, searchElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _communicationWithMonitoringStationGroup, searchElementsGroup, message.SearchText);

            message.SearchElementsGroups.Add(searchElementsGroup);
        }

        /// <summary>
        /// True when text matches neither the installer nor the service code; with an installer
        /// code of 1234, a monitor code of 1234 returns false and fails validation.
        /// </summary>
        private bool IsUniqueCode(string text)
        {
            return string.Compare(text, _intallerCode.Value) != 0 &&
                  string.Compare(text, _serviceCode.Value) != 0;
        }

        /// <summary>
        /// Adds an error entry, with a breadcrumb path to the group, for each listed field that
        /// fails its rule; firmware and monitor codes are checked only when supported, and the CID
        /// account only when SIA DC-09 is supported and currently selected.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            ValidatorAssistant.AddIfWrong(message, _serviceCode, $"{Resource.CommunicatorSettings} -> {Resource.AccessAndAuthorization}", this);
            ValidatorAssistant.AddIfWrong(message, _intallerCode, $"{Resource.CommunicatorSettings} -> {Resource.AccessAndAuthorization}", this);
            if (Support.FirmwareCode)
            {
                ValidatorAssistant.AddIfWrong(message, _firmwareCode, $"{Resource.CommunicatorSettings} -> {Resource.AccessAndAuthorization}", this);
            }
            if (Support.MonitorCode)
            {
                ValidatorAssistant.AddIfWrong(message, _monitorCode, $"{Resource.CommunicatorSettings} -> {Resource.AccessAndAuthorization}", this);
            }
            ValidatorAssistant.AddIfWrong(message, _simCard1Pin, $"{Resource.CommunicatorSettings} -> {Resource.AccessAndAuthorization}", this);
            // The protocol is read from the shared observable device, which the protocol action
            // keeps in step with the combo selection.
            if (Support.SiaIpDc09 && _context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.SiaIpDc09)
            {
                ValidatorAssistant.AddIfWrong(message, _cidAccountNumber, $"{Resource.CommunicatorSettings} -> {Resource.CommunicationWithAMonitoringStation}", this);
            }
        }

        /// <summary>
        /// Builds the item trees once, at construction, and removes items for features the current
        /// device lacks; Initialize later removes more items depending on the loaded configuration
        /// and authorization.
        /// </summary>
        private void InitializeGroups()
        {
            _isTestInactiveSimCard.Items = new List<ListItemModel> {_testInactiveSimCardEveryPeriod};
            _isDualSim.Items = new List<ListItemModel> {_simCard2Pin, _isTestInactiveSimCard};
            // The dual-SIM checkbox carries the second PIN and the inactive-card test as children,
            // so they appear under it.
            AccessAndAuthorizationGroup.Items = new List<ListItemModel>
            {
                _serviceCode,
                _intallerCode,
                _userCode,
                _simCard1Pin,
                _isDualSim
            };
            // The defaults-restoral lock acts as a master checkbox over the communication
            // parameters and web server locks.
            _isDefaultsRestoralLock.Items = new List<ListItemModel> {_isCommunicationParametersLock, _embeddedWWWServer};
            _useMonitorCode.Items = new List<ListItemModel> {_monitorCode};
            _useFirmwareCode.Items = new List<ListItemModel> {_firmwareCode};
            LocksGroup.Items = new List<ListItemModel>
            {
                _isDefaultsRestoralLock,
                _useFirmwareCode,
                _useMonitorCode,
                _temporarilyBlockAccess
            };
            // Removing the master lock from the group also removes its two children from view,
            // since they hang under it.
            if (!_context.CurrentContext.Properties.Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                LocksGroup.Items.Remove(_isDefaultsRestoralLock);
            }
            if (!_context.CurrentContext.Properties.Support.Locks.Contains(LockType.CommunicationParameters))
            {
                _isDefaultsRestoralLock.Items.Remove(_isCommunicationParametersLock);
            }
            if (!_context.CurrentContext.Properties.Support.Locks.Contains(LockType.EmbeddedWWWServer))
            {
                _isDefaultsRestoralLock.Items.Remove(_embeddedWWWServer);
            }
            if (!_context.CurrentContext.Properties.Support.Locks.Contains(LockType.TemporarilyBlockAccessAfterFailures))
            {
                LocksGroup.Items.Remove(_temporarilyBlockAccess);
            }
            _smartConnectEnabled.Items = new List<ListItemModel>
            {
                _smartConnectModel
            };
            SmartConnectGroup.Items = new List<ListItemModel>
            {
                _smartConnectEnabled
            };
            _isGsmWatchdog.Items = new List<ListItemModel>
            {
                _gsmReactAfterInactivityTime,
                _gsmResetDevice,
            };
            _isSleepWhenBatteryVoltageLessThan.Items = new List<ListItemModel>
            {
                _sleepWhenBatteryVoltageLessThan
            };
            CommunicationStabilityGroup.Items = new List<ListItemModel>
            {
                _reportPowerFailureLongerThan,
                _isSleepWhenBatteryVoltageLessThan,
                _sleepWhenLowDcVoltage,
                _isGsmWatchdog,
                _enableNonVolatileEvents,
            };
            // Power-failure reporting stays when the device supports either AC or DC reporting; DC
            // support also changes its label below.
            if (!_context.CurrentContext.Properties.Support.AC &&
                !_context.CurrentContext.Properties.Support.ReportDcPowerFailureLongerThan)
            {
                CommunicationStabilityGroup.Items.Remove(_reportPowerFailureLongerThan);
            }

            if (_context.CurrentContext.Properties.Support.ReportDcPowerFailureLongerThan)
            {
                _reportPowerFailureLongerThan.Text = Resource.ReportDcPowerFailureLongerThan;
            }

            if (!_context.CurrentContext.Properties.Support.NonVolatileEvents)
            {
                CommunicationStabilityGroup.Items.Remove(_enableNonVolatileEvents);
            }

            if (!_context.CurrentContext.Properties.Support.SleepWhenBatteryVoltageLessThan)
            {
                CommunicationStabilityGroup.Items.Remove(_isSleepWhenBatteryVoltageLessThan);
            }
            if (!_context.CurrentContext.Properties.Support.SleepWhenLowDcVoltage)
            {
                CommunicationStabilityGroup.Items.Remove(_sleepWhenLowDcVoltage);
            }
            // Devices without GSM lose the watchdog item and, with it, its time and reset
            // children.
            if (_context.CurrentContext.Properties.Support.NoGsm)
            {
                CommunicationStabilityGroup.Items.Remove(_isGsmWatchdog);
            }
                        
            // The monitoring station group holds only the protocol combo, with the CID account and
            // key combo nested under it.
            _communicationWithMonitoringStationGroup.Items = new List<ListItemModel>
            {
                _protocolType,
            };

            _protocolType.Items = new List<ListItemModel>
            {
                _cidAccountNumber,
                _siaDcEncryptionKey,
            };
        }

        /// <summary>
        /// Attaches change actions to the items; lock actions are attached only for locks the
        /// device supports, and most actions also update SummaryHelper flags or the validation
        /// rules.
        /// </summary>
        private void AddActions()
        {
            if (_context.CurrentContext.Properties.Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                // The master lock copies its state into both child locks and clears the
                // mixed-state text, since after this the children agree.
                _isDefaultsRestoralLock.ChangeStateAction = () =>
                {
                    SummaryHelper.IsDefaultsRestoralLocked = _isDefaultsRestoralLock.Checked;
                    _isCommunicationParametersLock.Checked = _embeddedWWWServer.Checked = _isDefaultsRestoralLock.Checked;
                    _isDefaultsRestoralLock.ToggleButtonText = string.Empty;
                };
            }
            if (_context.CurrentContext.Properties.Support.Locks.Contains(LockType.CommunicationParameters))
            {
                // After a child lock changes, the master shows Resource.Selected when the children
                // disagree and empty text when they all match; for example, communication lock
                // checked and web server unchecked gives Selected.
                _isCommunicationParametersLock.ChangeStateAction = () =>
                {
                    SummaryHelper.IsCommunicationParametersLocked = _isCommunicationParametersLock.Checked;
                    IEnumerable<CheckableListItemModel> checkableListItemModels = _isDefaultsRestoralLock.Items.OfType<CheckableListItemModel>();
                    // All on an empty sequence is true, so with no children both tests pass and
                    // the text is empty.
                    _isDefaultsRestoralLock.ToggleButtonText = !checkableListItemModels.All(e => e.Checked) && !checkableListItemModels.All(e => !e.Checked)
                        ? Resource.Selected
                        : string.Empty;
                };
            }
            if (_context.CurrentContext.Properties.Support.Locks.Contains(LockType.EmbeddedWWWServer))
            {
                _embeddedWWWServer.ChangeStateAction = () =>
                {
                    SummaryHelper.IsEmbeddedWWWServerLocked = _embeddedWWWServer.Checked;
                    IEnumerable<CheckableListItemModel> checkableListItemModels = _isDefaultsRestoralLock.Items.OfType<CheckableListItemModel>();
                    _isDefaultsRestoralLock.ToggleButtonText = !checkableListItemModels.All(e => e.Checked) && !checkableListItemModels.All(e => !e.Checked)
                        ? Resource.Selected
                        : string.Empty;
                };
            }
            // Mirrors the dual-SIM choice into the shared observable device as soon as it changes,
            // not only on write-back.
            _isDualSim.ChangeStateAction = () =>
            {
                _context.ObservableDevice.IsDualSim = _isDualSim.Checked;
            };
            // Appended with += so it runs after any action already present; for the master lock
            // this keeps the action set above, which an assignment here would discard, and the
            // order of these lines relative to that assignment matters.
            _temporarilyBlockAccess.ChangeStateAction += UpdateValidationRules;
            _isDefaultsRestoralLock.ChangeStateAction += UpdateValidationRules;


            // Assigned with =, so this replaces any earlier action on the item; both paths update
            // the summary flag and then the code rules, which depend on these checkboxes.
            _useMonitorCode.ChangeStateAction = () =>
            {
                SummaryHelper.DeviceStateDisplaymentLocked = _useMonitorCode.Checked;
                UpdateValidationRules();
            };
            _useFirmwareCode.ChangeStateAction = () =>
            {
                SummaryHelper.FirmwareVersionChangeLocked = _useFirmwareCode.Checked;
                UpdateValidationRules();
            };
            // Ignores selections that are not a protocol value, shows the SIA-only items when SIA
            // DC-09 is chosen, records the choice in the shared observable device and announces it
            // with ProtocolChangedMessage, even while initializing.
            _protocolType.ChangeStateAction = () =>
            {
                if (!(_protocolType.SelectedItem is MonitoringStationProtocolType selectedProtocolType))
                {
                    return;
                }
                _reportingFormatModel.IsVisible = selectedProtocolType == MonitoringStationProtocolType.SiaIpDc09;
                _siaDcEncryptionKey.IsVisible = selectedProtocolType == MonitoringStationProtocolType.SiaIpDc09;
                _cidAccountNumber.IsVisible = selectedProtocolType == MonitoringStationProtocolType.SiaIpDc09;
                _context.TransmitterObservableDevice.ProtocolType = selectedProtocolType;
                // During Initialize the selection comes from the loaded config, so the stored key
                // is left alone for Initialize to read; a user switch resets it to the new
                // protocol's default key.
                if (!_initializing)
                {
                    var defaultKey = selectedProtocolType == MonitoringStationProtocolType.SiaIpDc09
                        ? DefaultSiaDc09Key
                        : DefaultOsmKey;
                    _memoryMapService.SetParam<TransmitterTcpEncryptionKey>(_context.CurrentContext.Config, defaultKey);
                }
                _messenger.Publish(new ProtocolChangedMessage(this, selectedProtocolType));
            };
            // Does nothing while initializing; leaving Custom clears the custom key, and choosing
            // Custom opens the key dialog and awaits its result.
            _siaDcEncryptionKey.ChangeStateAction = async () =>
            {
                if (_initializing)
                {
                    return;
                }
                // The selection is compared as text, so a null selection becomes an empty string
                // and is treated as not Custom.
                if ($"{_siaDcEncryptionKey.SelectedItem}" != Resource.Custom)
                {
                    EncryptionKeyValueSiaDc09 = string.Empty;
                    return;
                }
                // A null result means the dialog gave no key; the previous key is then kept, and
                // if there was none the combo goes back to None, so Custom is never shown without
                // a key.
                var text = await GetEncryptionKey();
                EncryptionKeyValueSiaDc09 = text ?? EncryptionKeyValueSiaDc09;
                if (text == null && string.IsNullOrEmpty(EncryptionKeyValueSiaDc09))
                {
                    _siaDcEncryptionKey.SelectedItem = Resource.None;
                }
            };
        }

        /// <summary>
        /// Masks the peekable codes and PINs each time the view appears, so a value revealed
        /// earlier is hidden again.
        /// </summary>
        public override void ViewAppearing()
        {
            _simCard1Pin.DisplayValue = false;
            _simCard2Pin.DisplayValue = false;
            _intallerCode.DisplayValue = false;
            _serviceCode.DisplayValue = false;
            _userCode.DisplayValue = false;
        }

        /// <summary>
        /// Reads every setting from the current context's memory map into the items, showing or
        /// removing items according to the device's features and the authorization type.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
	        _initializing = true;
			GaltaLio.Domain.MemoryMap.Config memoryMap = _context.CurrentContext.Config;

			// Support is assigned before UpdateValidationRules and every later feature check, all
			// of which read it.
			Support = _context.CurrentContext.Properties.Support;
            
            IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;
            IsExpanded = IsInstallerMode;
            UpdateValidationRules();
            // In installer mode the access group is cut down to the user code alone; the later
            // removals from this group then find nothing to remove.
            if (IsInstallerMode)
            {
                AccessAndAuthorizationGroup.Items.Clear();
                AccessAndAuthorizationGroup.Items.Add(_userCode);
            }
            _serviceCode.Value = _memoryMapService.GetParam<TransmitterServiceCode>(memoryMap)
                .Value;
            _intallerCode.Value = _memoryMapService.GetParam<TransmitterInstallerCode>(memoryMap)
                .Value;
            if (Support.NoGsm)
            {
                AccessAndAuthorizationGroup.Items.Remove(_simCard1Pin);
            }
            else
            {
                _simCard1Pin.Value = _memoryMapService.GetParam<TransmitterPin1Code>(memoryMap)
                    .Value;
            }            
            // Installer sessions do not show the GSM watchdog.
            if (IsInstallerMode)
            {
                CommunicationStabilityGroup.Items.Remove(_isGsmWatchdog);
            }

            TransmitterGlobalOptions transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(memoryMap);
            // The web server item is a lock, so it is checked when the embedded HTTP server is
            // off; UpdateContext inverts it back the same way.
            _embeddedWWWServer.Checked = !transmitterGlobalOptions.IsEmbeddedHttpServer;
            if (Support.NonVolatileEvents)
            {
                _enableNonVolatileEvents.Checked = transmitterGlobalOptions.EnableNonVolatileEvents;
            }
            // Resets these static summary lock flags before the lock states are loaded.
            SummaryHelper.IsEmbeddedWWWServerLocked = false;
            SummaryHelper.IsDefaultsRestoralLocked = false;
            SummaryHelper.IsCommunicationParametersLocked = false;

            if (Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                TransmitterDefaultsRestoralLock transmitterDefaultsRestoralLock =
                    _memoryMapService.GetParam<TransmitterDefaultsRestoralLock>(memoryMap);
                // Any nonzero stored value counts as locked; UpdateContext writes back 1 or 0.
                _isDefaultsRestoralLock.Checked = transmitterDefaultsRestoralLock.Value != 0;
            }

            if (Support.Locks.Contains(LockType.CommunicationParameters))
            {
                TransmitterCommunicationParametersLock communicationParametersLock = _memoryMapService.GetParam<TransmitterCommunicationParametersLock>(memoryMap);
                _isCommunicationParametersLock.Checked = communicationParametersLock.Value != 0;
            }
            
            if (Support.DualSim)
            {
                _isDualSim.Checked = transmitterGlobalOptions.IsDualSim;
                _simCard2Pin.Value = _memoryMapService.GetParam<TransmitterSim2CardPin>(memoryMap).Value;
                // The test interval is stored in ten-millisecond units and shown in hours; a
                // stored 0 means the test is off, so the checkbox is cleared and the slider shows
                // the default interval instead of 0.
                var tmp = (long) GaltaLio.Utils.Converters.TenMilisecondsToHours(
                    _memoryMapService.GetParam<TransmitterTimeOfTestInactiveSimCard>(memoryMap)
                    .Value);
                _testInactiveSimCardEveryPeriod.Value =
                    tmp == 0 ? (long) GaltaLio.Utils.Converters.TenMilisecondsToHours(TransmitterTimeOfTestInactiveSimCard.Default) : tmp;
                _isTestInactiveSimCard.Checked = tmp > 0;
            }
            else
            {
                AccessAndAuthorizationGroup.Items.Remove(_isDualSim);
            }            
            if (Support.MonitorCode)
            {
                TransmitterMonitoringCodeSettings transmitterMonitoringCodeSettings = _memoryMapService.GetParam<TransmitterMonitoringCodeSettings>(memoryMap);
                _useMonitorCode.Checked = transmitterMonitoringCodeSettings.IsMonitoringDataEncrypted;
                _monitorCode.Value = _memoryMapService.GetParam<TransmitterMonitoringCode>(memoryMap)
                    .Value;
            }
            else
            {
                LocksGroup.Items.Remove(_useMonitorCode);
            }
            if (Support.FirmwareCode)
            {
                TransmitterFirmwareCodeSettings transmitterFirmwareCodeSettings = _memoryMapService.GetParam<TransmitterFirmwareCodeSettings>(memoryMap);
                _useFirmwareCode.Checked = transmitterFirmwareCodeSettings.IsFirmwarePasswordRequired;
                _firmwareCode.Value = _memoryMapService.GetParam<TransmitterFirmwareCode>(memoryMap)
                    .Value;
            }
            else
            {
                LocksGroup.Items.Remove(_useFirmwareCode);
            }
            if (Support.UserCode)
            {
                _userCode.Value = _memoryMapService.GetParam<TransmitterUserCode>(memoryMap).Value;
            }
            else
            {
                AccessAndAuthorizationGroup.Items.Remove(_userCode);
                RaisePropertyChanged(() => ShouldDisplayAccess);
            }

            // The stored delay is converted to seconds to match the combo's SEC custom type before
            // it is selected.
            var selectedValue = (double) GaltaLio.Utils.Converters.TenMilisecondsToSeconds(
                _memoryMapService
                    .GetParam<TransmitterDetectionPowerFailureAfterTime>(memoryMap).Value);
            _reportPowerFailureLongerThan.LoadValueFrom(selectedValue, true);

            if (!Support.NoGsm)
            {
                // The GSM watchdog settings fill the enable checkbox, the inactivity time and the
                // reset checkbox in one call.
                TransmitterWatchdogSettingsParam settings = _memoryMapService.GetParam<TransmitterWatchdogSettingsParam>(memoryMap, WatchdogType.Gsm);
                WatchdogAssistant.SetWatchdogControls<TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>(_isGsmWatchdog, _gsmReactAfterInactivityTime, _gsmResetDevice, settings);
            }
            if (Support.SleepWhenBatteryVoltageLessThan)
            {
                // Stored in thousandths of a volt, 0 meaning off; for example 11500 checks the box
                // and shows 11.5, while 0 clears it and parks the slider at its maximum of 12.
                ushort sleepWhenBatteryVoltage = _memoryMapService.GetParam<TransmitterSleepWhenBatteryVoltageLessThan>(memoryMap).Value;
                _isSleepWhenBatteryVoltageLessThan.Checked = sleepWhenBatteryVoltage > 0;
                _sleepWhenBatteryVoltageLessThan.Value = sleepWhenBatteryVoltage > 0
                    ? sleepWhenBatteryVoltage / 1000.0
                    : _sleepWhenBatteryVoltageLessThan.Max;
            }
            if (Support.SleepWhenLowDcVoltage)
            {
                ushort sleepWhenLowDcVoltage = _memoryMapService.GetParam<TransmitterSleepWhenLowDcVoltage>(memoryMap).Value;
                // Same thousandths scaling as the battery slider, with 0 shown as the slider
                // maximum of 13.
                _sleepWhenLowDcVoltage.Value = sleepWhenLowDcVoltage > 0
                    ? sleepWhenLowDcVoltage / 1000.0
                    : _sleepWhenLowDcVoltage.Max;
            }
            if (Support.Locks.Contains(LockType.TemporarilyBlockAccessAfterFailures))
            {
                // Any positive stored attempt count checks the box; UpdateContext writes 3 when
                // checked and 0 when not.
                _temporarilyBlockAccess.Checked = _memoryMapService.GetParam<TransmitterBadCodeAttempts>(memoryMap).Value > 0;
            }
            if (Support.SmartConnect)
            {
                _smartConnectEnabled.Checked = _memoryMapService.GetParam<TransmitterSmartConnectConfiguration>(memoryMap).IsEnabled;
                int panelModel = _memoryMapService.GetParam<TransmitterSmartConnectCentralPanelModel>(memoryMap).Value;
                // An undefined panel number would not match any combo item, so it is shown as
                // CPM_NOT_CONNECTED.
                _smartConnectModel.SelectedItem =
                    Enum.IsDefined(typeof(SmartConnectDeviceType), panelModel)
                        ? (SmartConnectDeviceType) panelModel
                        : SmartConnectDeviceType.CPM_NOT_CONNECTED;
            }
            if (Support.SiaIpDc09)
            {
                // The stored number is cast to the protocol enum and matched against the combo
                // items; a value not in the list yields null and falls back to ValnotecOsm.
                var selectedProtocolType =
        (MonitoringStationProtocolType) _memoryMapService.GetParam<TransmitterMonitoringStationProtocolType>(
            memoryMap).Value;
                _protocolType.SelectedItem =
                    _protocolType.ComboBoxItems.SingleOrDefault(e => (MonitoringStationProtocolType)e == selectedProtocolType)
                    ?? MonitoringStationProtocolType.ValnotecOsm;

                // Reads the protocol from the shared observable device, which the protocol action
                // sets when it runs on a selection change.
                if (_context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.SiaIpDc09)
                {
                    var encryptionKeySia = _memoryMapService.GetParam<TransmitterTcpEncryptionKey>(memoryMap).Value;
                    // A stored key equal to the SIA default is shown as None with no custom text;
                    // any other key is shown as Custom and kept as the custom text.
                    EncryptionKeyValueSiaDc09 = encryptionKeySia == DefaultSiaDc09Key ? string.Empty : encryptionKeySia;
                    _siaDcEncryptionKey.SelectedItem = encryptionKeySia == DefaultSiaDc09Key
                        ? Resource.None
                        : Resource.Custom;
                    _cidAccountNumber.Value = _memoryMapService.GetParam<CidAccountNumberParam>(memoryMap).Value;
                }
            }
            else
            {
                // Devices without SIA DC-09 get only ValnotecOsm in the protocol list.
                _protocolType.ComboBoxItems.Remove(MonitoringStationProtocolType.SiaIpDc09);
            }
            
            // Cleared only after all values are loaded, so actions fired by the assignments above
            // skip their side effects.
            _initializing = false;
        }

        /// <summary>
        /// Opens the key dialog with the hex and UTF-8 limits and the current custom key, and
        /// returns the string the navigation yields; the key change action treats a null result as
        /// no key given.
        /// </summary>
        protected async Task<string> GetEncryptionKey()
        {
            var parameters = new AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel
            {
                HexMaxSize = _siaEncryptionKeyMaxLength,
                Utf8MaxSize = _siaEncryptionKeyMaxLength / 2,
                IsHexCheckedVisible = true,
                EncryptionKey = EncryptionKeyValueSiaDc09,
            };
            // The dialog view model is built through the IoC container and given its title before
            // navigation shows it.
            var vm = MvvmCross.Mvx.IoCProvider.IoCConstruct<AddEncryptionKeyDialogViewModel>();
            vm.Title = Resource.EncryptionKey;

            return await _navigationService.Navigate<AddEncryptionKeyDialogViewModel.AddEncryptionKeyDialogInputModel, string>(vm, parameters);
        }
        /// <summary>
        /// Chooses the long or short code rule for the service, installer, monitor and firmware
        /// codes; it must rerun whenever Support or any of the lock checkboxes it reads changes,
        /// which Initialize and the lock actions do.
        /// </summary>
        private void UpdateValidationRules()
        {
            // When the device has no temporary block lock, that condition counts as met instead of
            // blocking the long rule.
            var checkForDeviceState = _context.CurrentContext.Properties.Support.Locks.Contains(LockType.TemporarilyBlockAccessAfterFailures)
                ? _temporarilyBlockAccess.Checked
                : true;
            // The long rule applies only on Grade3 devices with firmware code, monitor code,
            // defaults-restoral lock and, if supported, temporary block all checked; any one
            // unchecked keeps the short rule.
            var longCode = Support.Grade3 && _useFirmwareCode.Checked && _useMonitorCode.Checked &&
                           _isDefaultsRestoralLock.Checked && checkForDeviceState;

            Func<string, bool> isCodeText = longCode ? Functions.IsLongCodeText : Functions.IsCodeText;
            _serviceCode.ValueRegexAction = isCodeText;
            _serviceCode.WrongCodeInfo = longCode ? Resource.WrongCodeLongInfo : Resource.WrongCodeInfo;
            _intallerCode.ValueRegexAction = isCodeText;
            _intallerCode.WrongCodeInfo = longCode ? Resource.WrongCodeLongInfo : Resource.WrongCodeInfo;
            // Monitor and firmware codes must also differ from the installer and service codes;
            // the lambda captures the rule chosen on this call.
            _monitorCode.ValueRegexAction = text => isCodeText(text) && IsUniqueCode(text);
            _monitorCode.WrongCodeInfo = longCode ? Resource.WrongCodeLongInfo : Resource.WrongCodeInfo;
            _firmwareCode.ValueRegexAction = text => isCodeText(text) && IsUniqueCode(text);
            _firmwareCode.WrongCodeInfo = longCode ? Resource.WrongCodeLongInfo : Resource.WrongCodeInfo;
            
        }

        /// <summary>
        /// Writes item values into the given device's memory map; with validates true a field
        /// failing its rule is skipped and keeps its stored value, with validates false every field
        /// is written.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            GaltaLio.Domain.MemoryMap.Config memoryMap = device.Config;
            
            if (!validates || ValidatorAssistant.FieldValidates(_serviceCode))
            {
                _memoryMapService.SetParam<TransmitterServiceCode>(memoryMap, _serviceCode.Value);
            }
            if (!validates || ValidatorAssistant.FieldValidates(_intallerCode))
            {
                _memoryMapService.SetParam<TransmitterInstallerCode>(memoryMap, _intallerCode.Value);
            }
            // The first SIM PIN is written only for devices with GSM, matching Initialize, which
            // removes it otherwise.
            if (!Support.NoGsm)
            {
                if (!validates || ValidatorAssistant.FieldValidates(_simCard1Pin))
                {
                    _memoryMapService.SetParam<TransmitterPin1Code>(memoryMap, _simCard1Pin.Value);
                }
            }
            if (Support.DualSim)
            {
                // Option groups are read, changed in one flag and written back, so the other flags
                // in the same parameter keep their stored values.
                TransmitterGlobalOptions options = _memoryMapService.GetParam<TransmitterGlobalOptions>(memoryMap);
                options.IsDualSim = _isDualSim.Checked;
                _memoryMapService.SetParam(memoryMap, options);
                if (!validates || ValidatorAssistant.FieldValidates(_simCard2Pin))
                {
                    _memoryMapService.SetParam<TransmitterSim2CardPin>(memoryMap, _simCard2Pin.Value);
                }
                // The period slider is hidden while the test checkbox is unchecked, and a hidden
                // slider reads 0, so unchecking stores zero, which the loader reads as off.
                _memoryMapService.SetParam<TransmitterTimeOfTestInactiveSimCard>(memoryMap,
                    (uint) GaltaLio.Utils.Converters.HoursToTenMiliseconds(_testInactiveSimCardEveryPeriod.Value));
            }
            if (Support.MonitorCode)
            {
                // Encryption flag and monitor code are written separately; the flag is written
                // even when the code fails validation.
                TransmitterMonitoringCodeSettings settings = _memoryMapService.GetParam<TransmitterMonitoringCodeSettings>(memoryMap);
                settings.IsMonitoringDataEncrypted = _useMonitorCode.Checked;
                _memoryMapService.SetParam(memoryMap, settings);
                if (!validates || ValidatorAssistant.FieldValidates(_monitorCode))
                {
                    _memoryMapService.SetParam<TransmitterMonitoringCode>(memoryMap, _monitorCode.Value);
                }
            }
            if (Support.FirmwareCode)
            {
                TransmitterFirmwareCodeSettings settings = _memoryMapService.GetParam<TransmitterFirmwareCodeSettings>(memoryMap);
                settings.IsFirmwarePasswordRequired = _useFirmwareCode.Checked;
                _memoryMapService.SetParam(memoryMap, settings);
                if (!validates || ValidatorAssistant.FieldValidates(_firmwareCode))
                {
                    _memoryMapService.SetParam<TransmitterFirmwareCode>(memoryMap, _firmwareCode.Value);
                }
            }
            if (Support.UserCode)
            {
                if (!validates || ValidatorAssistant.FieldValidates(_userCode))
                {
                    _memoryMapService.SetParam<TransmitterUserCode>(memoryMap, _userCode.Value);
                }
            }
            // Lock states are stored as 1 for checked and 0 for unchecked, the form Initialize
            // reads as nonzero or zero.
            if (Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                _memoryMapService.SetParam<TransmitterDefaultsRestoralLock>(memoryMap,
                    _isDefaultsRestoralLock.Checked ? 1 : 0);
            }
            if (Support.Locks.Contains(LockType.CommunicationParameters))
            {
                _memoryMapService.SetParam<TransmitterCommunicationParametersLock>(memoryMap,
                    _isCommunicationParametersLock.Checked ? 1 : 0);
            }
            if (Support.Locks.Contains(LockType.EmbeddedWWWServer))
            {
                // Reads the global options again so the dual-SIM flag written above is kept, then
                // stores the inverted web server lock as the HTTP server flag.
                TransmitterGlobalOptions options = _memoryMapService.GetParam<TransmitterGlobalOptions>(memoryMap);
                options.IsEmbeddedHttpServer = !_embeddedWWWServer.Checked;
                _memoryMapService.SetParam(memoryMap, options);
            }
            if (Support.SmartConnect)
            {
                TransmitterSmartConnectConfiguration settings = _memoryMapService.GetParam<TransmitterSmartConnectConfiguration>(memoryMap);
                settings.IsEnabled = _smartConnectEnabled.Checked;
                _memoryMapService.SetParam(memoryMap, settings);

                // The selected panel model is stored as its number narrowed to ushort; Initialize
                // maps numbers that are not defined members back to CPM_NOT_CONNECTED.
                _memoryMapService.SetParam<TransmitterSmartConnectCentralPanelModel>(
                    memoryMap,
                    (ushort) (int) _smartConnectModel.SelectedItem);
            }
            // Global options are read once more and written back whether or not non-volatile
            // events are supported; only the flag for them changes, and only when supported.
            var transmitterGlobalOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(memoryMap);
            if (_context.CurrentContext.Properties.Support.NonVolatileEvents)
            {
                transmitterGlobalOptions.EnableNonVolatileEvents = _enableNonVolatileEvents.Checked;
            }
            _memoryMapService.SetParam(memoryMap, transmitterGlobalOptions);
            
            // The combo's value is in seconds because of its SEC custom type and is converted to
            // ten-millisecond units for storage.
            double selectedValue = _reportPowerFailureLongerThan.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterDetectionPowerFailureAfterTime>(memoryMap,
                (uint) GaltaLio.Utils.Converters.SecondsToTenMiliseconds(selectedValue));
            
            if (!Support.NoGsm)
            {
                // The current GSM watchdog options are passed in so that the assistant builds the
                // new settings from them and the three watchdog items.
                TransmitterWatchdogOptionsParam currentParam = _memoryMapService.GetParam<TransmitterWatchdogOptionsParam>(memoryMap, (int)WatchdogType.Gsm);
                WatchdogSettingsParam<TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam> newParam = WatchdogAssistant.SetWatchdogParams<TransmitterWatchdogSettingsParam, TransmitterWatchdogTimeoutParam, TransmitterWatchdogOptionsParam>(WatchdogType.Gsm, currentParam, _isGsmWatchdog, _gsmReactAfterInactivityTime, _gsmResetDevice);
                _memoryMapService.SetParam(memoryMap, newParam);
            }
            if (Support.SleepWhenBatteryVoltageLessThan)
            {
                // Unchecked stores 0, which Initialize reads as off; checked stores the slider
                // value times 1000 with the fraction cut off, so 11.5 becomes 11500.
                var sleepWhenBatteryVoltageLessThan = _isSleepWhenBatteryVoltageLessThan.Checked
                    ? (long)(_sleepWhenBatteryVoltageLessThan.Value * 1000)
                    : 0;
                _memoryMapService.SetParam<TransmitterSleepWhenBatteryVoltageLessThan>(memoryMap, sleepWhenBatteryVoltageLessThan);
            }
            if (Support.SleepWhenLowDcVoltage)
            {
                // This slider has no checkbox, so its value is always scaled by 1000 and stored.
                var sleepWhenLowDcVoltage = (long)(_sleepWhenLowDcVoltage.Value * 1000);
                _memoryMapService.SetParam<TransmitterSleepWhenLowDcVoltage>(memoryMap, sleepWhenLowDcVoltage);
            }
            if (_context.CurrentContext.Properties.Support.Locks.Contains(LockType.TemporarilyBlockAccessAfterFailures))
            {
                // Checked stores an attempt count of 3, unchecked stores 0.
                byte value = _temporarilyBlockAccess.Checked ? (byte)3 : (byte)0;
                _memoryMapService.SetParam<TransmitterBadCodeAttempts>(memoryMap, value);
            }
            if (_context.CurrentContext.Properties.Support.SiaIpDc09)
            {
                var settings = _memoryMapService.GetParam<TransmitterMonitoringStationProtocolType>(device.Config);
                // The protocol written comes from the combo's observable selection.
                settings.ProtocolType = (MonitoringStationProtocolType) _protocolType.SelectedItemObservable;
                _memoryMapService.SetParam(device.Config, settings);

                // SIA DC-09 stores the custom key or, when it is blank, the SIA default;
                // ValnotecOsm stores the OSM default key; neither leaves text as initialized.
                var text = string.Empty;
                if (_context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.SiaIpDc09)
                {
                    text = string.IsNullOrWhiteSpace(EncryptionKeyValueSiaDc09) ? DefaultSiaDc09Key : EncryptionKeyValueSiaDc09;
                }
                else if (_context.TransmitterObservableDevice.ProtocolType == MonitoringStationProtocolType.ValnotecOsm)
                {
                    text = DefaultOsmKey;
                }
                _memoryMapService.SetParam<TransmitterTcpEncryptionKey>(device.Config, text);
                // The CID account is written under the same validation switch as the codes,
                // whichever protocol is selected.
                if (!validates || ValidatorAssistant.FieldValidates(_cidAccountNumber))
                {
                    _memoryMapService.SetParam<CidAccountNumberParam>(device.Config, _cidAccountNumber.Value);
                }
            }
        }
    }
}
