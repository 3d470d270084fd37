/*
 * Presents the control panel's settings as nested list items (codes and SIM PINs, locks, keypad
 * options, wireless device loss, power and GSM watchdog, output chirp timing, and a photo server
 * with network and APN parameters), and moves their values to and from the device configuration
 * through IMemoryMapService. The constructor builds the items, nests them and attaches change
 * actions. Each NewConfigurationMessage runs Initialize, which reads Support and the authorization
 * type, loads values, removes unsupported items and attaches the actions again. ViewAppearing
 * refreshes the network, APN and code length fields, UpdateContext writes everything back, and
 * Validate and Search fill their messages. Validate and UpdateContext read Support directly, so
 * Initialize must run first.
 */
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.CPX.CustomParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.Keypads.Models;
using GaltaLio.Domain.WirelessDevices.RemoteControllers.Models;
using VALNOTEC.Config.Two.Core.Utils;
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Models;
using GaltaLio.Utils;
using GaltaLio.Domain.Users;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ControlPanelSettingsViewModel : BaseViewModel, IContextUpdater
    {
        /// <summary>
        /// Top-level groups shown by the view. Their Items lists are filled once, in
        /// InitializeGroups. Initialize only removes entries from them and never adds any, so an
        /// item removed for one device stays gone for the rest of this instance's life.
        /// </summary>
        private GroupListItemModel _accessAndAuthorizationGroup = new GroupListItemModel { Text = Resource.AccessAndAuthorization };
        private GroupListItemModel _locksGroup = new GroupListItemModel { Text = Resource.Locks };
        /// <summary>
        /// Starts without a title. Initialize sets Text to the keypad-and-remote-controller
        /// resource or the keypad resource, depending on
        /// Support.ControlPanelSettingsKeypadAndRemotesBothSupported.
        /// </summary>
        private GroupListItemModel _keypadGroup = new GroupListItemModel();
        private GroupListItemModel _lossOfWirelessDevicesGroup = new GroupListItemModel { Text = Resource.LossOfWirelessDevices };
        private GroupListItemModel _communicationStabilityGroup = new GroupListItemModel { Text = Resource.PowerSupplyAndCommunicationStability };
        private GroupListItemModel _outputChirpOptions = new GroupListItemModel { Text = Resource.WiredOutputsChirp };
        /// <summary>
        /// Set in Initialize from the connection's authorization type. It hides the photo server
        /// group, the locks and the loss-of-wireless group, and it hides the communication
        /// parameters lock item.
        /// </summary>
        private bool _isInstallerMode;
        /// <summary>
        /// These password items and the port items below take the messenger. A C# field initializer
        /// cannot refer to an instance field, so they are built in the constructor instead of here.
        /// </summary>
        private readonly PasswordTextListItemModel _simCard1Pin;
        private readonly PasswordTextListItemModel _simCard2Pin;
        /// <summary>
        /// Parent checkbox for the backup SIM. Its children are the second SIM PIN and the inactive
        /// SIM test. When Support.DualSim is false, Initialize removes it from the access group.
        /// </summary>
        private readonly CheckableListItemModel _isDualSim = new CheckableListItemModel { Text = Resource.UseBackupSimCard };
        /// <summary>
        /// Loaded as checked only when the stored test period is above zero. A stored zero leaves
        /// it unchecked while its slider shows the default period.
        /// </summary>
        private readonly CheckableListItemModel _isTestInactiveSimCard = new CheckableListItemModel { Text = Resource.TestInactiveSimCard };
        /// <summary>
        /// Period in whole hours, from 1 to 24. The configuration keeps it in the unit converted by
        /// TenMilisecondsToHours and HoursToTenMiliseconds.
        /// </summary>
        private readonly SliderListItemModel _testInactiveSimCardEveryPeriod = new SliderListItemModel
        {
            Text = Resource.EveryPeriod,
            Min = 1,
            Max = 24,
            Sufix = Resource.UnitHoursSufix,
            LargeChange = 3
        };
        /// <summary>
        /// Its change action is CheckEnableEdit. That method asks for administrator authorization
        /// and flips the checkbox back if authorization is refused.
        /// </summary>
        private readonly CheckableListItemModel _isUsersRemoteManagementEnable = new CheckableListItemModel { Text = Resource.UsersRemoteManagementEnable };
        /// <summary>
        /// A fixed list of hour choices. Because CustomValueType is HOUR,
        /// SelectedValueInCustomValueType yields hours, which UpdateContext converts with
        /// HoursToTenMiliseconds before storing.
        /// </summary>
        private readonly ComboBoxTimeItemModel _lossOfWirelessDevicesTimeToDetect = new ComboBoxTimeItemModel
        {
            Text = Resource.TimeToDetect,
            ComboBoxItems = new List<object>
            {
                TimeElement.HOUR_7,
                TimeElement.HOUR_8,
                TimeElement.HOUR_9,
                TimeElement.HOUR_10,
                TimeElement.HOUR_11,
                TimeElement.HOUR_12,
                TimeElement.HOUR_14,
                TimeElement.HOUR_15,
                TimeElement.HOUR_16,
                TimeElement.HOUR_18,
                TimeElement.HOUR_19,
                TimeElement.HOUR_20
            },
            CustomValueType = TimeValue.TimeType.HOUR
        };
        /// <summary>
        /// Checked when the stored repeat interval is above zero. Its only child is the repeat
        /// slider.
        /// </summary>
        private readonly CheckableListItemModel _isCyclicallySendingNotifications = new CheckableListItemModel { Text = Resource.RepeatNotification };
        /// <summary>
        /// Repeat interval in hours, from 2 to 24. A stored zero is shown as
        /// CpxLossOfWirelessDeviceRepeatEvery.Default converted to hours.
        /// </summary>
        private readonly SliderListItemModel _lossOfWirelessDevicesRepeatEvery = new SliderListItemModel
        {
            Text = Resource.RepeatEvery,
            Min = 2,
            Max = 24,
            Sufix = Resource.UnitHoursSufix,
            LargeChange = 3
        };
        /// <summary>
        /// Preset choices come from TimeElementFactory.SignalTimeElements. A custom value can be
        /// typed in milliseconds, from 40 to 100000. It is loaded through
        /// TenMilisecondsToMiliseconds and saved through MilisecondsToTenMiliseconds.
        /// </summary>
        private readonly ComboBoxTimeItemModel _signalDuration = new ComboBoxTimeItemModel
        {
            Text = Resource.SignalDuration,
            ComboBoxItems = TimeElementFactory.SignalTimeElements.Cast<object>().ToList(),
            CustomValueSelector = new NumericListItemModel
            {
                Text = Resource.SignalDuration,
                Min = 40,
                Max = 100000,
                Sufix = Resource.UnitMilisecondSufix
            },
            CustomValueType = TimeValue.TimeType.MS
        };
        /// <summary>
        /// Built the same way as the signal duration. It maps to
        /// CpxChirpOptionsDelayBetweenSignals.
        /// </summary>
        private readonly ComboBoxTimeItemModel _delayBetweenSignals = new ComboBoxTimeItemModel
        {
            Text = Resource.DelayBetweenSignals,
            ComboBoxItems = TimeElementFactory.SignalTimeElements.Cast<object>().ToList(),
            CustomValueSelector = new NumericListItemModel
            {
                Text = Resource.DelayBetweenSignals,
                Min = 40,
                Max = 100000,
                Sufix = Resource.UnitMilisecondSufix
            },
            CustomValueType = TimeValue.TimeType.MS
        };
        /// <summary>
        /// Parent of the inactivity time and the device reset option. WatchdogAssistant fills these
        /// three controls from the GSM watchdog parameter and builds that parameter back from them.
        /// </summary>
        private readonly CheckableListItemModel _isGsmWatchdog = new CheckableListItemModel { Text = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG };
        /// <summary>
        /// The choices come from TimeElementFactory.WatchdogElements, and the custom value is in
        /// minutes.
        /// </summary>
        private readonly ComboBoxTimeItemModel _gsmReactAfterInactivityTime = new ComboBoxTimeItemModel
        {
            Text = Resource.AfterTime,
            ComboBoxItems = TimeElementFactory.WatchdogElements.Cast<object>().ToList(),
            CustomValueType = TimeValue.TimeType.MIN
        };
        private readonly CheckableListItemModel _gsmResetDevice = new CheckableListItemModel { Text = Resource.DeviceReset };
        /// <summary>
        /// The choices range from seconds up to hours, and the custom value type is seconds. The
        /// stored value is converted with TenMilisecondsToSeconds on load and
        /// SecondsToTenMiliseconds on save.
        /// </summary>
        private readonly ComboBoxTimeItemModel _reportPowerFailureLongerThan = new ComboBoxTimeItemModel
        {
            Text = Resource.ReportPowerFailureLongerThan,
            ComboBoxItems = new List<object>
            {
                TimeElement.SEC_10,
                TimeElement.SEC_15,
                TimeElement.SEC_20,
                TimeElement.MIN_1,
                TimeElement.MIN_1_SEC_30,
                TimeElement.MIN_4,
                TimeElement.MIN_5,
                TimeElement.MIN_7,
                TimeElement.MIN_8,
                TimeElement.MIN_11,
                TimeElement.MIN_25,
                TimeElement.HOUR_3_MIN_30,
                TimeElement.HOUR_6,
                TimeElement.HOUR_7,
                TimeElement.HOUR_8,
                TimeElement.HOUR_9,
                TimeElement.HOUR_16,
                TimeElement.HOUR_17,
                TimeElement.HOUR_18
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// At most 7 characters, checked by Functions.IsCodeText. UpdateContext writes each code
        /// only when it validates, or when it is called with validates set to false.
        /// </summary>
        private readonly PasswordTextListItemModel _serviceCode;
        private readonly PasswordTextListItemModel _intallerCode;
        /// <summary>
        /// Its change action copies the checked state into SummaryHelper.IsPremisesLocked.
        /// </summary>
        private readonly CheckableListItemModel _isPremisesLock = new CheckableListItemModel { Text = Resource.PremisesArming };
        /// <summary>
        /// A parent whose children are the communication parameters lock and the embedded WWW
        /// server lock. Toggling it sets both children to its own state.
        /// </summary>
        private readonly CheckableListItemModel _isDefaultsRestoralLock = new CheckableListItemModel { Text = Resource.DefaultsRestoral };
        /// <summary>
        /// Hidden in installer mode; Initialize sets IsVisible to the opposite of IsInstallerMode.
        /// </summary>
        private readonly CheckableListItemModel _isCommunicationParametersLock = new CheckableListItemModel { Text = Resource.CommunicationParameters };
        /// <summary>
        /// The first choice, INACTIVE, stands for the option being off. UpdateContext writes
        /// IsAfterDisarmingDisableAlarmHistoryNotification as false only when INACTIVE is selected.
        /// The Info set here is replaced in Initialize when
        /// Support.AlarmHistoryNotificationDisabling is true.
        /// </summary>
        private readonly ComboBoxTimeItemModel _alarmHistoryNotificationDisablingDelay = new ComboBoxTimeItemModel
        {
            Text = Resource.AlarmHistoryNotificationDisablingDelay,
            ComboBoxItems = new List<object> {
                TimeElement.INACTIVE,
                TimeElement.SEC_10,
                TimeElement.SEC_15,
                TimeElement.SEC_20,
                TimeElement.SEC_30,
                TimeElement.MIN_1,
                TimeElement.MIN_1_SEC_30,
                TimeElement.MIN_2,
                TimeElement.MIN_2_SEC_30,
                TimeElement.MIN_4,
                TimeElement.MIN_4_SEC_30,
                TimeElement.MIN_5,
                TimeElement.MIN_7,
                TimeElement.MIN_15
            },
            CustomValueType = TimeValue.TimeType.SEC,
            Info = new Kp3wKeypad().NameShortcut ?? ""
        };
        /// <summary>
        /// Both this item and _requestArmingConfirmationInCaseOfFailure map to the same system
        /// option. Initialize keeps this one only when Support.WiredKeypad is false. UpdateContext
        /// writes this one first and then overwrites it from the wired item when wired keypads are
        /// supported.
        /// </summary>
        private readonly CheckableListItemModel _isRequestArmingConfirmationInCaseOfFailure = new CheckableListItemModel
        {
            Text = Resource.RequireDoubleArmingInTheEventOfZoneOrSystemFailure,
            Info = $"{new Kp3wKeypad().NameShortcut}, {new Rc30RemoteController().NameShortcut}"
        };
        /// <summary>
        /// Removed from the keypad group when Support.QuickArming is false.
        /// </summary>
        private readonly CheckableListItemModel _isAllowQuickArmingWithoutUserAuthorization = new CheckableListItemModel { Text = Resource.AllowQuickArmingWithoutUserAuthorization };
        /// <summary>
        /// Accepts lengths from 4 to 7. UpdateContext stores it as a byte. Its change action pushes
        /// a new length to ObservableDevice and announces it with AccessCodeLengthChangedMessage.
        /// </summary>
        private readonly NumericListItemModel _accessCodeLength = new NumericListItemModel
        {
            Text = Resource.AccessCodeLength,
            Min = 4,
            Max = 7
        };
        /// <summary>
        /// This item and the five after it are kept only when Support.WiredKeypad is true.
        /// Otherwise Initialize removes them and UpdateContext skips them.
        /// </summary>
        private readonly CheckableListItemModel _showFailuresHistoryWithSystemDiode = new CheckableListItemModel { Text = Resource.ShowFailuresHistoryWithSYSTEMDiode };
        private readonly CheckableListItemModel _ignoreAtsFailure = new CheckableListItemModel { Text = Resource.IgnoreAtsFailure };
        private readonly CheckableListItemModel _requestArmingConfirmationInCaseOfFailure = new CheckableListItemModel { Text = Resource.RequestArmingConfirmationInCaseOfFailure };
        private readonly CheckableListItemModel _accessToAlarmAndFaultMemoryRequiresAuthorization = new CheckableListItemModel { Text = Resource.AccessToAlarmAndFaultMemoryRequiresAuthorization };
        /// <summary>
        /// While this is checked, its change action hides the option that shows the partition
        /// arming mode instead of interlocking states.
        /// </summary>
        private readonly CheckableListItemModel _alarmsAndInputsInterlockingStatesAreNotDisplayed = new CheckableListItemModel { Text = Resource.AlarmsAndInputsInterlockingStatesAreNotDisplayed };
        private readonly CheckableListItemModel _temporaryKeyboardLockAfterThreeAccessFailures = new CheckableListItemModel { Text = Resource.TemporaryKeyboardLockAfterThreeAccessFailures };
        private readonly CheckableListItemModel _useDuressCode = new CheckableListItemModel { Text = Resource.UseDuressCode };
        private readonly CheckableListItemModel _showPartitionArmingModeInsteadOfInputsInterlockingStates = new CheckableListItemModel { Text = Resource.ShowPartitionArmingModeInsteadOfInputsInterlockingStates };
        /// <summary>
        /// The mapping is inverted. Checked means the lock is on, which is stored as
        /// IsEmbeddedHttpServer = false. So a stored true shows as unchecked.
        /// </summary>
        private readonly CheckableListItemModel _embeddedWWWServer = new CheckableListItemModel { Text = Resource.WWWServer };
        private readonly CheckableListItemModel _preventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged = new CheckableListItemModel { Text = Resource.PreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged };
        /// <summary>
        /// True only when the device supports wireless devices and the session is not in installer
        /// mode.
        /// </summary>
        private bool _lossOfWirelessGroupVisible;
        /// <summary>
        /// Capability flags of the connected device, taken from the current context in Initialize.
        /// They stay null until then.
        /// </summary>
        private DeviceSupportedProperties _support;
        /// <summary>
        /// Its tree is Ethernet (address, port, IP mode with five network fields) and Cellular
        /// (SIM1 and SIM2 headers, each with address, port and an APN header).
        /// </summary>
        private GroupListItemModel _photoServerGroup = new GroupListItemModel { Text = Resource.PhotoServer };
        /// <summary>
        /// Initialize checks it when the SIM1 photo server address is not empty. When it is
        /// unchecked, UpdateContext writes an empty SIM1 address.
        /// </summary>
        private readonly CheckableListItemModel _isCellularNetworkPhotoServer = new CheckableListItemModel { Text = Resource.CellularNetwork };
        /// <summary>
        /// Initialize checks it when the Ethernet photo server address is not empty. When it is
        /// unchecked, UpdateContext writes an empty Ethernet address.
        /// </summary>
        private readonly CheckableListItemModel _isEthernetPhotoServer = new CheckableListItemModel { Text = Resource.EthernetAndWifi };
        private readonly TextListItemModel _ethernetPhotoServerAddress = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.Address,
            ValueRegexAction = Functions.IsValidBasicText,
            Hint = Resource.ServerAddressHint,
            IsVisible = false
        };
        /// <summary>
        /// Port items accept at most 5 characters, checked by Functions.IsValidPort. They are built
        /// in the constructor because they need the messenger.
        /// </summary>
        private readonly TextNumericPortListItemModel _ethernetPhotoServerPortNumber;
        /// <summary>
        /// Static or DHCP. The selection is derived from the stored address by IpUtils.GetIpType in
        /// ViewAppearing. Picking DHCP hides the five fields below, and UpdateContext then writes
        /// them as empty strings.
        /// </summary>
        private readonly ComboBoxListItemModel _networkParameterIP = new ComboBoxListItemModel
        {
            Text = Resource.Ip,
            ComboBoxItems = new List<object> { IpType.Static, IpType.DHCP },
            IsVisible = false
        };
        /// <summary>
        /// The only network field with a ValueRegexAction. It is also the only one that Validate
        /// checks and that UpdateContext gates on FieldValidates.
        /// </summary>
        private readonly TextListItemModel _networkParameterAddress = new TextListItemModel(TextListItemModel.ValueMaxLength_15)
        {
            Text = Resource.AddressIP,
            IsVisible = false,
            ValueRegexAction = Functions.IsValidBasicText,
            Hint = Resource.AddressIPHint,
        };
        /// <summary>
        /// Mask, gate and both DNS fields have no ValueRegexAction. UpdateContext writes them
        /// without a FieldValidates check.
        /// </summary>
        private readonly TextListItemModel _networkParameterMask = new TextListItemModel(TextListItemModel.ValueMaxLength_15)
        {
            Text = Resource.Mask,
            IsVisible = false,
            Hint = Resource.MaskHint,
        };
        private readonly TextListItemModel _networkParameterGate = new TextListItemModel(TextListItemModel.ValueMaxLength_15)
        {
            Text = Resource.Gate,
            IsVisible = false,
            Hint = Resource.GateHint,
        };
        private readonly TextListItemModel _networkParameterDns1 = new TextListItemModel(TextListItemModel.ValueMaxLength_15)
        {
            Text = Resource.DNS1,
            IsVisible = false,
            Hint = Resource.DNS1Hint,
        };
        private readonly TextListItemModel _networkParameterDns2 = new TextListItemModel(TextListItemModel.ValueMaxLength_15)
        {
            Text = Resource.DNS2,
            IsVisible = false,
            Hint = Resource.DNS2Hint,
        };
        private HeaderListItemModel _sim1PhotoServerGroup = new HeaderListItemModel
        {
            Text = Resource.SIM1,
            IsVisible = false,
        };
        private readonly TextListItemModel _sim1PhotoServerAddress = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.Address,
            ValueRegexAction = Functions.IsValidBasicText,
            Hint = Resource.ServerAddressHint
        };
        private readonly TextNumericPortListItemModel _sim1PhotoServerPortNumber;
        /// <summary>
        /// Shown only while both the backup SIM and the cellular photo server checkboxes are
        /// checked. The change actions of those two checkboxes keep this in step.
        /// </summary>
        private HeaderListItemModel _sim2PhotoServerGroup = new HeaderListItemModel
        {
            Text = Resource.SIM2,
            IsVisible = false,
        };
        /// <summary>
        /// Unlike the SIM1 address, UpdateContext writes this address as entered, whatever the
        /// cellular checkbox state.
        /// </summary>
        private readonly TextListItemModel _sim2PhotoServerAddress = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.Address,
            ValueRegexAction = Functions.IsValidBasicText,
            Hint = Resource.ServerAddressHint
        };
        private readonly TextNumericPortListItemModel _sim2PhotoServerPortNumber;
        /// <summary>
        /// Nested under the SIM1 header. Its three fields are loaded in ViewAppearing, not in
        /// Initialize.
        /// </summary>
        private readonly HeaderListItemModel _primaryApnGroup = new HeaderListItemModel
        {
            Text = Resource.APNParameters,
            IsVisible = false
        };
        private readonly TextListItemModel _primaryApnName = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.APN,
            Hint = Resource.APNNameHint
        };
        private readonly TextListItemModel _primaryApnUserId = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.UserId,
            Hint = Resource.APNUserIdHint
        };
        private readonly PasswordTextListItemModel _primaryApnUserPassword;
        /// <summary>
        /// Nested under the SIM2 header. Its fields are loaded and saved only when the current
        /// context reports dual SIM support.
        /// </summary>
        private readonly HeaderListItemModel _backupApnGroup = new HeaderListItemModel
        {
            Text = Resource.APNParameters
        };
        private readonly TextListItemModel _backupApnName = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.APN
        };
        private readonly TextListItemModel _backupApnUserId = new TextListItemModel(TextListItemModel.ValueMaxLength_31)
        {
            Text = Resource.UserId
        };
        private readonly PasswordTextListItemModel _backupApnUserPassword;
        /// <summary>
        /// Injected services: the shared device context, the parameter reader and writer, and the
        /// app configuration that holds the stored administrator code.
        /// </summary>
        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IAppConfigurationService _appConfigurationService;
        /// <summary>
        /// Set to true while Initialize loads the remote management checkbox, so that
        /// CheckEnableEdit returns at once if loading fires the change action.
        /// </summary>
        private bool _noActions;
        /// <summary>
        /// Stays false until Initialize has loaded the remote management checkbox. It is also
        /// cleared while CheckEnableEdit awaits authorization, so a second toggle during the dialog
        /// does nothing.
        /// </summary>
        private bool _canShowAccessToModifyUsersDialog;
        /// <summary>
        /// The access code length last taken from ObservableDevice. The length change action
        /// compares the control's new value with it to decide whether to publish a change.
        /// </summary>
        private int _lastAccessCodeLength;

        /// <summary>
        /// Group properties raise property change through SetProperty, so the view rebinds when a
        /// group instance is replaced.
        /// </summary>
        public GroupListItemModel AccessAndAuthorizationGroup
        {
            get => _accessAndAuthorizationGroup;
            set => SetProperty(ref _accessAndAuthorizationGroup, value);
        }

        public GroupListItemModel LocksGroup
        {
            get => _locksGroup;
            set => SetProperty(ref _locksGroup, value);
        }
        public GroupListItemModel KeypadGroup
        {
            get => _keypadGroup;
            set => SetProperty(ref _keypadGroup, value);
        }

        public GroupListItemModel LossOfWirelessDevicesGroup
        {
            get => _lossOfWirelessDevicesGroup;
            set => SetProperty(ref _lossOfWirelessDevicesGroup, value);
        }


        public GroupListItemModel CommunicationStabilityGroup
        {
            get => _communicationStabilityGroup;
            set => SetProperty(ref _communicationStabilityGroup, value);
        }
        public GroupListItemModel OutputChirpOptions
        {
            get => _outputChirpOptions;
            set => SetProperty(ref _outputChirpOptions, value);
        }

        /// <summary>
        /// PhotoServerGroupVisibility and ShouldDisplayLocks depend on this value, so their change
        /// is raised here as well.
        /// </summary>
        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set
            {
                SetProperty(ref _isInstallerMode, value);
                RaisePropertyChanged(() => PhotoServerGroupVisibility);
                RaisePropertyChanged(() => ShouldDisplayLocks);
            }
        }
        public bool LossOfWirelessGroupVisible
        {
            get => _lossOfWirelessGroupVisible;
            set => SetProperty(ref _lossOfWirelessGroupVisible, value);
        }
        /// <summary>
        /// The same two computed properties depend on Support and are raised after it changes.
        /// </summary>
        public DeviceSupportedProperties Support
        {
            get => _support;
            set
            {
                SetProperty(ref _support, value);
                RaisePropertyChanged(() => PhotoServerGroupVisibility);
                RaisePropertyChanged(() => ShouldDisplayLocks);
            }
        }
        public GroupListItemModel PhotoServerGroup
        {
            get => _photoServerGroup;
            set => SetProperty(ref _photoServerGroup, value);
        }

        /// <summary>
        /// False while Support is null. Otherwise it is true only when the device supports a photo
        /// server and the session is not in installer mode.
        /// </summary>
        public bool PhotoServerGroupVisibility => (Support?.PhotoServer ?? false) && !IsInstallerMode;

        /// <summary>
        /// Needs a non-empty Locks collection. A null Support or a null Locks gives false, and
        /// installer mode hides the locks in every case.
        /// </summary>
        public bool ShouldDisplayLocks => (Support?.Locks?.Any() ?? false) && !IsInstallerMode;

        /// <summary>
        /// The order matters. Items are built first, then InitializeGroups links them, then
        /// AddActions attaches handlers that read those links. Subscriptions use strong references,
        /// and their tokens are kept in _subscriptionTokens.
        /// </summary>
        public ControlPanelSettingsViewModel(IDataContext context, IMemoryMapService memoryMapService, IAppConfigurationService appConfigurationService)
        {
            // The label comes from a template with "{0}" replaced by the SIM number. Input is
            // further limited to 8 characters, and CanPeek lets the user reveal the value.
            _simCard1Pin = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_15, _messenger)
            {
                Text = Resource.SimCardPinTemplate.Replace("{0}","1"),
                Hint = Resource.EnterSimCardPin,
                CanPeek = true,
                MaxLength = 8
            };
            _simCard2Pin = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_15, _messenger)
            {
                Text = Resource.SimCardPinTemplate.Replace("{0}", "2"),
                Hint = Resource.EnterSimCardPin,
                CanPeek = true,
                MaxLength = 8
            };
            // Service and installer codes use the 7-character limit and IsCodeText validation.
            _serviceCode = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_7, _messenger)
            {
                Text = Resource.ServiceCode,
                Hint = Resource.EnterServiceCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            _intallerCode = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_7, _messenger)
            {
                Text = Resource.InstallerCode,
                Hint = Resource.EnterInstallerCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };
            // APN passwords allow non-numeric input, up to 31 characters.
            _primaryApnUserPassword = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _backupApnUserPassword = new PasswordTextListItemModel(PasswordTextListItemModel.ValueMaxLength_31, _messenger)
            {
                Text = Resource.UserPassword,
                CanPeek = true,
                IsNumericOnly = false,
                Hint = Resource.EnterPassword
            };
            _ethernetPhotoServerPortNumber = new TextNumericPortListItemModel(TextListItemModel.ValueMaxLength_5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint,
                IsVisible = false
            };            
            _sim1PhotoServerPortNumber = new TextNumericPortListItemModel(TextListItemModel.ValueMaxLength_5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint
            };
            _sim2PhotoServerPortNumber = new TextNumericPortListItemModel(TextListItemModel.ValueMaxLength_5, _messenger)
            {
                Text = Resource.Port,
                ValueRegexAction = Functions.IsValidPort,
                Hint = Resource.PortNumberHint
            };
            // Title doubles as the header of the search result group that Search builds.
            Title = Resource.ControlPanelSettings;
            // The tree must exist before AddActions runs, because the change actions of the
            // defaults-restoral children read _isDefaultsRestoralLock.Items.
            InitializeGroups();
            AddActions();
            // NewConfigurationMessage loads values, ValidateMessage and SearchMessage collect
            // items, and AccessCodeLengthChangedMessage resyncs the code length.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<AccessCodeLengthChangedMessage>(AccessCodeLengthChanged, MvxReference.Strong));
            _context = context;
            _memoryMapService = memoryMapService;
            _appConfigurationService = appConfigurationService;
        }
        /// <summary>
        /// Collects matching items from six groups under one header. The group is added to the
        /// message even when nothing matches.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchedElementsGroup = new SearchedElementsGroup
            {
                Header = Title
            };
            SearchAssistant.AddGroup(this, _accessAndAuthorizationGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _locksGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _keypadGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _lossOfWirelessDevicesGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _outputChirpOptions, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _photoServerGroup, searchedElementsGroup, message.SearchText);
            message.SearchElementsGroups.Add(searchedElementsGroup);
        }
        /// <summary>
        /// Adds each failing item, with a breadcrumb path for display. SIM PINs and codes are
        /// reported under access and authorization, photo server fields under photo server, and the
        /// network address under Ethernet network parameters.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            message.AddIfWrong(_serviceCode, Resource.ControlPanelSettings + " -> " + Resource.AccessAndAuthorization, this);
            message.AddIfWrong(_intallerCode, Resource.ControlPanelSettings + " -> " + Resource.AccessAndAuthorization, this);
            message.AddIfWrong(_simCard1Pin, Resource.ControlPanelSettings + " -> " + Resource.AccessAndAuthorization, this);
            // The second SIM PIN is checked only on dual-SIM devices. Its item is otherwise
            // removed from the view, so it could not be fixed.
            if (Support.DualSim)
            {
                message.AddIfWrong(_simCard2Pin, Resource.ControlPanelSettings + " -> " + Resource.AccessAndAuthorization, this);
            }

            if (Support.PhotoServer)
            {
                message.AddIfWrong(_ethernetPhotoServerAddress, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_ethernetPhotoServerPortNumber, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_sim1PhotoServerAddress, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_sim1PhotoServerPortNumber, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_sim2PhotoServerAddress, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_sim2PhotoServerPortNumber, Resource.ControlPanelSettings + " -> " + Resource.PhotoServer, this);
                message.AddIfWrong(_networkParameterAddress, Resource.Ethernet + " -> " + Resource.NetworkParameters, this);
            }
        }

        /// <summary>
        /// Builds the item trees once. Parent items hold children in Items, for example the
        /// Ethernet checkbox holds the address, the port and the IP combo, and the combo holds the
        /// five network fields.
        /// </summary>
        private void InitializeGroups()
        {
            _isTestInactiveSimCard.Items = new List<ListItemModel> { _testInactiveSimCardEveryPeriod };
            _isDualSim.Items = new List<ListItemModel> { _simCard2Pin, _isTestInactiveSimCard };
            _primaryApnGroup.Items = new List<ListItemModel> { _primaryApnName, _primaryApnUserId, _primaryApnUserPassword };

            // The SIM1 header carries the primary APN header, and the SIM2 header carries the
            // backup APN header. The APN fields therefore show inside the cellular photo server
            // section.
            _sim1PhotoServerGroup.Items = new List<ListItemModel> { _sim1PhotoServerAddress, _sim1PhotoServerPortNumber, _primaryApnGroup };
            _backupApnGroup.Items = new List<ListItemModel> { _backupApnName, _backupApnUserId, _backupApnUserPassword };
            _sim2PhotoServerGroup.Items = new List<ListItemModel> { _sim2PhotoServerAddress, _sim2PhotoServerPortNumber, _backupApnGroup };
            _isCellularNetworkPhotoServer.Items = new List<ListItemModel> { _sim1PhotoServerGroup, _sim2PhotoServerGroup };
            _networkParameterIP.Items = new List<ListItemModel> { _networkParameterAddress, _networkParameterMask, _networkParameterGate,
                _networkParameterDns1, _networkParameterDns2 };
            _isEthernetPhotoServer.Items = new List<ListItemModel> { _ethernetPhotoServerAddress, _ethernetPhotoServerPortNumber, _networkParameterIP };
            PhotoServerGroup.Items = new List<ListItemModel> { _isEthernetPhotoServer, _isCellularNetworkPhotoServer };

            AccessAndAuthorizationGroup.Items = new List<ListItemModel>
            {
                _serviceCode,
                _intallerCode,
                _simCard1Pin,
                _isDualSim
            };
            // The communication parameters lock and the WWW server lock are children of the
            // defaults restoral lock, not direct members of LocksGroup.
            _isDefaultsRestoralLock.Items = new List<ListItemModel> { _isCommunicationParametersLock, _embeddedWWWServer };
            LocksGroup.Items = new List<ListItemModel>
            {
                _isPremisesLock,
                _isDefaultsRestoralLock,
                _accessCodeLength,
                _isUsersRemoteManagementEnable
            };
            KeypadGroup.Items = new List<ListItemModel>{
                _showFailuresHistoryWithSystemDiode,
                _ignoreAtsFailure,
                _requestArmingConfirmationInCaseOfFailure,
                _accessToAlarmAndFaultMemoryRequiresAuthorization,
                _alarmsAndInputsInterlockingStatesAreNotDisplayed,
                _temporaryKeyboardLockAfterThreeAccessFailures,
                _useDuressCode,
                _showPartitionArmingModeInsteadOfInputsInterlockingStates,
                _preventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged,
                _isRequestArmingConfirmationInCaseOfFailure,
                _isAllowQuickArmingWithoutUserAuthorization,
                _alarmHistoryNotificationDisablingDelay
            };
            // The repeat slider sits under its checkbox, and the GSM watchdog options sit under
            // the watchdog checkbox.
            _isCyclicallySendingNotifications.Items = new List<ListItemModel> { _lossOfWirelessDevicesRepeatEvery };
            
            LossOfWirelessDevicesGroup.Items = new List<ListItemModel>
            {
                _lossOfWirelessDevicesTimeToDetect,
                _isCyclicallySendingNotifications
            };
            
            _isGsmWatchdog.Items = new List<ListItemModel> { _gsmReactAfterInactivityTime, _gsmResetDevice };
            CommunicationStabilityGroup.Items = new List<ListItemModel>
            {
                _reportPowerFailureLongerThan,
                _isGsmWatchdog
            };
            OutputChirpOptions.Items = new List<ListItemModel>
            {
                _signalDuration,
                _delayBetweenSignals
            };
        }

        /// <summary>
        /// Runs in the constructor and again at the end of Initialize. Each call assigns
        /// ChangeStateAction with "=", so handlers are replaced rather than stacked.
        /// </summary>
        private void AddActions()
        {
            // With DHCP selected, all five static network fields are hidden. With Static selected,
            // they are shown. The cast expects SelectedItem to hold an IpType.
            _networkParameterIP.ChangeStateAction = () =>
            {
                bool isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
                _networkParameterAddress.IsVisible = !isDhcp;
                _networkParameterMask.IsVisible = !isDhcp;
                _networkParameterGate.IsVisible = !isDhcp;
                _networkParameterDns1.IsVisible = !isDhcp;
                _networkParameterDns2.IsVisible = !isDhcp;
            };
            _isUsersRemoteManagementEnable.ChangeStateAction = CheckEnableEdit;
            // Toggling the Ethernet checkbox recomputes the same visibility from the current IP
            // selection, so the network fields match it when the section expands.
            _isEthernetPhotoServer.ChangeStateAction = () =>
            {
                bool isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
                _networkParameterAddress.IsVisible = !isDhcp;
                _networkParameterMask.IsVisible = !isDhcp;
                _networkParameterGate.IsVisible = !isDhcp;
                _networkParameterDns1.IsVisible = !isDhcp;
                _networkParameterDns2.IsVisible = !isDhcp;
            };
            // Mirrors the backup SIM choice into ObservableDevice. It also re-evaluates the SIM2
            // photo server header, for example dual SIM on with cellular off keeps it hidden.
            _isDualSim.ChangeStateAction = () =>
            {
                _context.ObservableDevice.IsDualSim = _isDualSim.Checked;
                _sim2PhotoServerGroup.IsVisible = _isDualSim.Checked && _isCellularNetworkPhotoServer.Checked;
            };
            _isCellularNetworkPhotoServer.ChangeStateAction = () => _sim2PhotoServerGroup.IsVisible = _isDualSim.Checked && _isCellularNetworkPhotoServer.Checked;
            // SummaryHelper lock flags follow the checkboxes through these actions. Initialize
            // resets them before the lock values load.
            _isPremisesLock.ChangeStateAction = () => SummaryHelper.IsPremisesLocked = _isPremisesLock.Checked;
            _isDefaultsRestoralLock.ChangeStateAction = () =>
            {
                SummaryHelper.IsDefaultsRestoralLocked = _isDefaultsRestoralLock.Checked;
                // Both children take the parent's state in one chained assignment. Clearing
                // ToggleButtonText then drops any partial-selection marker.
                _isCommunicationParametersLock.Checked = _embeddedWWWServer.Checked = _isDefaultsRestoralLock.Checked;
                _isDefaultsRestoralLock.ToggleButtonText = string.Empty;
            };
            // A child change recomputes the parent's marker. Mixed states show Resource.Selected,
            // and all-equal states show nothing. For example, the communication lock checked with
            // the WWW server lock unchecked gives Selected.
            _isCommunicationParametersLock.ChangeStateAction = () =>
            {
                SummaryHelper.IsCommunicationParametersLocked = _isCommunicationParametersLock.Checked;
                var items = _isDefaultsRestoralLock.Items.OfType<CheckableListItemModel>();
                _isDefaultsRestoralLock.ToggleButtonText = !items.All(e => e.Checked) && !items.All(e => !e.Checked) ? Resource.Selected : string.Empty;
            };
            _embeddedWWWServer.ChangeStateAction = () =>
            {
                SummaryHelper.IsEmbeddedWWWServerLocked = _embeddedWWWServer.Checked;
                var items = _isDefaultsRestoralLock.Items.OfType<CheckableListItemModel>();
                _isDefaultsRestoralLock.ToggleButtonText = !items.All(e => e.Checked) && !items.All(e => !e.Checked) ? Resource.Selected : string.Empty;
            };
            // Hides the partition arming mode option while interlocking states are not displayed.
            _alarmsAndInputsInterlockingStatesAreNotDisplayed.ChangeStateAction = () => _showPartitionArmingModeInsteadOfInputsInterlockingStates.IsVisible = !_alarmsAndInputsInterlockingStatesAreNotDisplayed.Checked;
            // Publishes only when the new length differs from _lastAccessCodeLength. For example,
            // a change from 4 to 6 sets the device length to 6 and sends OldLength 4, NewLength 6.
            // _lastAccessCodeLength itself is not changed here.
            _accessCodeLength.ChangeStateAction = () =>
            {
                var newLength = (int)_accessCodeLength.ObservableValue;
                if (newLength != _lastAccessCodeLength)
                {
                    _context.ObservableDevice.AccessCodeLength = (int)_accessCodeLength.Value;
                    _messenger.Publish(new AccessCodeLengthChangedMessage(this) { NewLength = newLength, OldLength = _lastAccessCodeLength });
                }
            };
        }

        /// <summary>
        /// Acts only on messages whose old and new lengths are equal, resyncing the field and the
        /// control from ObservableDevice. Messages with different lengths, including those this
        /// class publishes, leave it unchanged.
        /// </summary>
        private void AccessCodeLengthChanged(AccessCodeLengthChangedMessage message)
        {
            if(message.OldLength == message.NewLength)
            {
                _lastAccessCodeLength = _context.ObservableDevice.AccessCodeLength;
                _accessCodeLength.Value = _context.ObservableDevice.AccessCodeLength;
            }
        }

        /// <summary>
        /// Runs as async void from the change action. The guards skip it while Initialize loads the
        /// checkbox and while a previous check is still awaiting.
        /// </summary>
        private async void CheckEnableEdit()
        {
            if (_noActions)
                return;
            if (!_canShowAccessToModifyUsersDialog)
                return;
            // The flag is cleared before awaiting. If the revert below fires the change action
            // again, that nested call returns early instead of opening another dialog.
            _canShowAccessToModifyUsersDialog = false;
            // If the device has no user in the Admin category, this is null and CheckCode shows
            // the dialog.
            IUser adminCode = _context.ObservableDevice.Users.FirstOrDefault(user => user.Category == UserCategoryType.Administrator);
            // If authorization fails, the checkbox is flipped back, which undoes the user's
            // toggle.
            if (!await CheckCode(adminCode))
                _isUsersRemoteManagementEnable.Checked = !_isUsersRemoteManagementEnable.Checked;
            _canShowAccessToModifyUsersDialog = true;
            return;
        }

        /// <summary>
        /// Returns true without a dialog when the stored admin code is non-null and equals the
        /// administrator user's code. A missing administrator makes adminUser?.Code null, which
        /// never matches a non-null code. Otherwise it shows the access dialog with the user and
        /// returns the dialog's result.
        /// </summary>
        private async Task<bool> CheckCode(IUser adminUser)
        {
            var devicePassword = _appConfigurationService.GetAdminCode();
            if (devicePassword != null && devicePassword == adminUser?.Code)
                return true;
            var vm = Mvx.IoCProvider.IoCConstruct<AccessToModifyUsersDialogViewModel>();
            vm.Title = Resource.AccessToModifyUsers;
            return await _navigationService.Navigate<IUser, bool>(vm, adminUser);
        }

        /// <summary>
        /// Runs each time the view appears. It hides the revealed passwords, resyncs the access
        /// code length and reloads the network and APN fields from the current configuration.
        /// </summary>
        public override void ViewAppearing()
        {
            _simCard1Pin.DisplayValue = false;
            _simCard2Pin.DisplayValue = false;
            _intallerCode.DisplayValue = false;
            _serviceCode.DisplayValue = false;
            // Setting _lastAccessCodeLength before the control value means the resulting change
            // action sees equal lengths and publishes nothing.
            _lastAccessCodeLength = _context.ObservableDevice.AccessCodeLength;
            _accessCodeLength.Value = _context.ObservableDevice.AccessCodeLength;
            var config = _context.CurrentContext.Config;
            var ethernetNetworkParametersIp = _memoryMapService.GetParam<CpxEthernetNetworkParametersAddress>(config).Value;
            _networkParameterAddress.Value = ethernetNetworkParametersIp;
            _networkParameterMask.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersMask>(config).Value;
            _networkParameterGate.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersGate>(config).Value;
            _networkParameterDns1.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersDns1>(config).Value;
            _networkParameterDns2.Value = _memoryMapService.GetParam<CpxEthernetNetworkParametersDns2>(config).Value;
            // The IP mode is inferred from the stored address, and no separate mode value is read.
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(ethernetNetworkParametersIp);
            _networkParameterIP.SelectedItem = IpUtils.GetIpType(ethernetNetworkParametersIp);

            _primaryApnName.Value = _memoryMapService.GetParam<CpxPrimaryNameApn>(config).Value;
            _primaryApnUserId.Value = _memoryMapService.GetParam<CpxPrimaryUseIdApn>(config).Value;
            _primaryApnUserPassword.Value = _memoryMapService.GetParam<CpxPrimaryUserPasswordApn>(config).Value;
            // Backup APN values are read only on dual-SIM devices, based on the current context's
            // Support rather than the Support property.
            if(_context.CurrentContext.Properties.Support.DualSim)
            {
                _backupApnName.Value = _memoryMapService.GetParam<CpxBackupNameApn>(config).Value;
                _backupApnUserId.Value = _memoryMapService.GetParam<CpxBackupUseIdApn>(config).Value;
                _backupApnUserPassword.Value = _memoryMapService.GetParam<CpxBackupUserPasswordApn>(config).Value;
            }
        }

        /// <summary>
        /// Loads every control from the current configuration and prunes unsupported items. Support
        /// and IsInstallerMode are set first because most later branches test them.
        /// </summary>
        private void Initialize(NewConfigurationMessage obj)
        {
            var config = _context.CurrentContext.Config;
            Support = _context.CurrentContext.Properties.Support;
            IsInstallerMode = _context.CurrentContext.AuthorizationType == GaltaLio.Domain.Connection.AuthorizationType.Installer;
            _isCommunicationParametersLock.IsVisible = !IsInstallerMode;
            var globalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
            // The backup SIM checkbox comes from the global options flag. The same
            // CpxGlobalOptions instance is reused below for the WWW server lock.
            _isDualSim.Checked = globalOptions.IsDualSimEnable;

            _simCard1Pin.Value = _memoryMapService.GetParam<CpxSim1CardPin>(config).Value;
            // On dual-SIM devices, the second PIN and the inactive SIM test are loaded. Otherwise
            // the backup SIM checkbox, with its children, is removed from the access group.
            if (Support.DualSim)
            {
                _simCard2Pin.Value = _memoryMapService.GetParam<CpxSim2CardPin>(config).Value;
                int timeTestSimCard = (int)(_memoryMapService.GetParam<CpxTestInactiveSimCard>(config).Value.TenMilisecondsToHours());
                _testInactiveSimCardEveryPeriod.Value = timeTestSimCard == 0 ? (int)CpxTestInactiveSimCard.Default.TenMilisecondsToHours() : timeTestSimCard;
                _isTestInactiveSimCard.Checked = timeTestSimCard > 0;
            }
            else
                AccessAndAuthorizationGroup.Items.Remove(_isDualSim);

            // The guard flags bracket only this load, so CheckEnableEdit cannot open the
            // authorization dialog for a value coming from configuration.
            _noActions = true;
            _canShowAccessToModifyUsersDialog = false;
            var restrictions = _memoryMapService.GetParam<CpxRestrictions>(config);
            _isUsersRemoteManagementEnable.Checked = restrictions.IsAllowUsersRemoteManagement;
            _canShowAccessToModifyUsersDialog = true;
            _noActions = false;

            // Loss-of-wireless settings load only on devices with wireless support. A stored
            // repeat of zero is shown as the default with notifications unchecked, following the
            // same pattern as the SIM test.
            if (Support.WirelessDevice)
            {
                double timeToDetected = _memoryMapService.GetParam<CpxTimeToDetectLossOfWirelessDevice>(config).Value.TenMilisecondsToHours();
                _lossOfWirelessDevicesTimeToDetect.LoadValueFrom(timeToDetected, true);
                int repeatTime = (int)(_memoryMapService.GetParam<CpxLossOfWirelessDeviceRepeatEvery>(config).Value.TenMilisecondsToHours());
                _lossOfWirelessDevicesRepeatEvery.Value = repeatTime == 0
                    ? (int)CpxLossOfWirelessDeviceRepeatEvery.Default.TenMilisecondsToHours()
                    : repeatTime;
                _isCyclicallySendingNotifications.Checked = repeatTime > 0;
            }

            // Chirp timings are stored in ten-millisecond units and converted to milliseconds for
            // the combo, which may fall back to its custom millisecond value.
            uint delayBetweenSignals = _memoryMapService.GetParam<CpxChirpOptionsDelayBetweenSignals>(config).Value.TenMilisecondsToMiliseconds();
            _delayBetweenSignals.LoadValueFrom(delayBetweenSignals, false);
            uint signalDuration = _memoryMapService.GetParam<CpxChirpOptionsSignalDuration>(config).Value.TenMilisecondsToMiliseconds();
            _signalDuration.LoadValueFrom(signalDuration, false);
            // The GSM watchdog parameter is fetched for WatchdogType.Gsm, and the assistant sets
            // the checkbox, the time and the reset option from it.
            var cpxWatchdogSettingsParam = _memoryMapService.GetParam<CpxWatchdogSettingsParam>(
                    config, WatchdogType.Gsm);
            WatchdogAssistant.SetWatchdogControls(_isGsmWatchdog, _gsmReactAfterInactivityTime,
                    _gsmResetDevice, cpxWatchdogSettingsParam);
            // The power failure delay is converted to seconds before selecting a matching combo
            // entry.
            double reportPowerFailureLongerThan = _memoryMapService.GetParam<CpxDetectionPowerFailureAfterTime>(config).Value.TenMilisecondsToSeconds();
            _reportPowerFailureLongerThan.LoadValueFrom(reportPowerFailureLongerThan, true);
            // Photo server values load only on devices that support them.
            if (Support.PhotoServer)
            {
                _ethernetPhotoServerAddress.Value =
                    _memoryMapService.GetParam<CpxEthernetPhotoServerAddress>(config).Value;
                // Ports are normalized through long.TryParse. For example, "00080" becomes "80",
                // and empty or non-numeric text becomes an empty string.
                _ethernetPhotoServerPortNumber.Value =
                    long.TryParse(_memoryMapService.GetParam<CpxEthernetPhotoServerPort>(config).Value, out var portNumber) ? portNumber.ToString() : string.Empty;
                _sim1PhotoServerAddress.Value =
                    _memoryMapService.GetParam<CpxSim1PhotoServerAddress>(config).Value;
                _sim1PhotoServerPortNumber.Value =
                    long.TryParse(_memoryMapService.GetParam<CpxSim1PhotoServerPort>(config).Value, out long port1) ? port1.ToString() : string.Empty;
                _sim2PhotoServerAddress.Value =
                    _memoryMapService.GetParam<CpxSim2PhotoServerAddress>(config).Value;
                _sim2PhotoServerPortNumber.Value =
                    long.TryParse(_memoryMapService.GetParam<CpxSim2PhotoServerPort>(config).Value, out long port2) ? port2.ToString() : string.Empty;
                // Each connection checkbox is checked from whether its address is present, not
                // from a separate stored flag.
                _isEthernetPhotoServer.Checked = !string.IsNullOrEmpty(_ethernetPhotoServerAddress.ObservableValue);
                _isCellularNetworkPhotoServer.Checked = !string.IsNullOrEmpty(_sim1PhotoServerAddress.ObservableValue);
            }
            // Codes are loaded on every device, with no support check.
            _serviceCode.Value = _memoryMapService.GetParam<CpxServiceCode>(config).Value;
            _intallerCode.Value = _memoryMapService.GetParam<CpxInstallerCode>(config).Value;
            // Resets all summary lock flags to unlocked on every new configuration, before the
            // locks load. The change actions set them again when the checkboxes change.
            bool lockValue = false;
            SummaryHelper.IsPremisesLocked = 
            SummaryHelper.IsEmbeddedWWWServerLocked = 
            SummaryHelper.IsDefaultsRestoralLocked = 
            SummaryHelper.IsCommunicationParametersLocked = lockValue;
            // The WWW server lock loads inverted from IsEmbeddedHttpServer when supported.
            // Otherwise a removal from LocksGroup is attempted.
            if (Support.Locks.Contains(LockType.EmbeddedWWWServer))
            {
                _embeddedWWWServer.Checked = !globalOptions.IsEmbeddedHttpServer;
            }
            else
            {
                LocksGroup.Items.Remove(_embeddedWWWServer);
            }
            // System options feed most keypad and lock checkboxes below. Each supported option is
            // loaded, and each unsupported one is removed from its group.
            var systemOptions = _memoryMapService.GetParam<CpxSystemOptions>(config);

            if (Support.QuickArming)
            {
                _isAllowQuickArmingWithoutUserAuthorization.Checked = systemOptions.IsAllowQuickArmingWithoutUserAuthorization;
            }
            else
            {
                KeypadGroup.Items.Remove(_isAllowQuickArmingWithoutUserAuthorization);
            }
            // The keypad group title depends on whether keypads and remote controllers are both
            // supported.
            KeypadGroup.Text = Support.ControlPanelSettingsKeypadAndRemotesBothSupported
                ? Resource.KeypadAndRemoteController
                : Resource.Keypad;
            if (Support.UseDuressCode)
            {
                _useDuressCode.Checked = systemOptions.IsUseDuressCode;
            }
            else
            {
                KeypadGroup.Items.Remove(_useDuressCode);
            }

            // With wired keypads, the six wired options load and the non-wired arming confirmation
            // item is removed. Without them, the six are removed and the non-wired item loads the
            // same confirmation flag.
            if (Support.WiredKeypad)
            {
                _showFailuresHistoryWithSystemDiode.Checked =
                    systemOptions.IsShowFailuresHistoryWithSystemDiode;
                _ignoreAtsFailure.Checked =
                    systemOptions.IsIgnoreAtsFailure;
                _requestArmingConfirmationInCaseOfFailure.Checked =
                    systemOptions.IsRequestArmingConfirmationInCaseOfFailure;
                _accessToAlarmAndFaultMemoryRequiresAuthorization.Checked =
                    systemOptions.IsAccessToAlarmAndFaultMemoryRequiresAuthorization;
                _alarmsAndInputsInterlockingStatesAreNotDisplayed.Checked =
                    systemOptions.IsAlarmsAndInputsInterlockingStatesAreNotDisplayed;
                _temporaryKeyboardLockAfterThreeAccessFailures.Checked =
                    systemOptions.IsTemporaryKeyboardLockAfterThreeAccessFailures;
                KeypadGroup.Items.Remove(_isRequestArmingConfirmationInCaseOfFailure);
            }
            else
            {
                KeypadGroup.Items.Remove(_showFailuresHistoryWithSystemDiode);
                KeypadGroup.Items.Remove(_ignoreAtsFailure);
                KeypadGroup.Items.Remove(_requestArmingConfirmationInCaseOfFailure);
                KeypadGroup.Items.Remove(_accessToAlarmAndFaultMemoryRequiresAuthorization);
                KeypadGroup.Items.Remove(_alarmsAndInputsInterlockingStatesAreNotDisplayed);
                KeypadGroup.Items.Remove(_temporaryKeyboardLockAfterThreeAccessFailures);
                _isRequestArmingConfirmationInCaseOfFailure.Checked =
                    systemOptions.IsRequestArmingConfirmationInCaseOfFailure;
            }
            if (Support.PartitionArmingModeInsteadInputsInterlockingStates)
            {
                _showPartitionArmingModeInsteadOfInputsInterlockingStates.Checked =
                    systemOptions.IsShowPartitionArmingModeInsteadOfInputsInterlockingStates;
            }
            else
            {
                KeypadGroup.Items.Remove(_showPartitionArmingModeInsteadOfInputsInterlockingStates);
            }
            if (Support.PreventArming)
            {
                _preventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged.Checked =
                    systemOptions.IsPreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged;
            }
            else
            {
                KeypadGroup.Items.Remove(_preventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged);
            }
            if (Support.Locks.Contains(LockType.Premises))
            {
                _isPremisesLock.Checked = systemOptions.IsPremisesLock;
            }
            else
            {
                LocksGroup.Items.Remove(_isPremisesLock);
            }
            if (Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                _isDefaultsRestoralLock.Checked = systemOptions.IsDefaultsRestoralLock;
            }
            else
            {
                LocksGroup.Items.Remove(_isDefaultsRestoralLock);
            }
            if (Support.Locks.Contains(LockType.CommunicationParameters))
            {
                var cpxCommunicationParametersLock = _memoryMapService.GetParam<CpxCommunicationParametersLock>(config);
                _isCommunicationParametersLock.Checked = cpxCommunicationParametersLock.IsLock;
            }
            else
            {
                LocksGroup.Items.Remove(_isCommunicationParametersLock);
            }

            // The wireless group is hidden in installer mode or when wireless devices are
            // unsupported.
            LossOfWirelessGroupVisible = !IsInstallerMode && Support.WirelessDevice;
            // When the disable-after-disarming flag is off, the delay combo shows INACTIVE. This
            // holds whether or not the delay is supported.
            if (!systemOptions.IsAfterDisarmingDisableAlarmHistoryNotification)
            {
                _alarmHistoryNotificationDisablingDelay.SelectedItem = TimeElement.INACTIVE;
            }
            // Setting _lastAccessCodeLength first makes the change action see the device length.
            // If the stored parameter differs from ObservableDevice, a change message is
            // published.
            if (Support.AccessCodeLength)
            {
                var userCodeLength = _memoryMapService.GetParam<CpxUserCodeLength>(config);
                _lastAccessCodeLength = _context.ObservableDevice.AccessCodeLength;
                _accessCodeLength.Value = userCodeLength.Value;
            }
            else
                LocksGroup.Items.Remove(_accessCodeLength);
            if (Support.AlarmHistoryNotificationDisabling)
            {

                // The delay loads only when the flag is on. A stored value whose absolute size is
                // below 0.1 seconds, such as 0, is shown as SEC_20 instead of a zero entry.
                double alarmHistoryNotificationDisablingDelay = _memoryMapService.GetParam<CpxAlarmHistoryNotificationDisablingDelay>(config).Value.TenMilisecondsToSeconds();
                if (systemOptions.IsAfterDisarmingDisableAlarmHistoryNotification)
                {
                    if(Math.Abs(alarmHistoryNotificationDisablingDelay) < 0.1)
                    {
                        _alarmHistoryNotificationDisablingDelay.SelectedItem = TimeElement.SEC_20;
                    }
                    else
                    {
                        _alarmHistoryNotificationDisablingDelay.LoadValueFrom(alarmHistoryNotificationDisablingDelay, true);
                    }
                }
                // Info names where the setting applies: only wired keypads, or the keypad model's
                // NameShortcut. When keypads and remotes are both supported, the item is removed
                // from the keypad group anyway.
                _alarmHistoryNotificationDisablingDelay.Info = !Support.ControlPanelSettingsKeypadAndRemotesBothSupported
                    ? Resource.OnlyForWiredKeypad
                    : new Kp3wKeypad().NameShortcut ?? "";
                if (Support.ControlPanelSettingsKeypadAndRemotesBothSupported)
                {
                    KeypadGroup.Items.Remove(_alarmHistoryNotificationDisablingDelay);
                }
            }
            else
            {
                KeypadGroup.Items.Remove(_alarmHistoryNotificationDisablingDelay);
            }

            // The actions are attached again after loading, replacing those set in the
            // constructor.
            AddActions();
        }

        /// <summary>
        /// Writes every control back into the given device's configuration, mostly as
        /// read-modify-write of parameter objects. When validates is true, fields that fail
        /// FieldValidates are skipped and keep their old stored value. When it is false, they are
        /// written as entered.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            if (!validates || _simCard1Pin.FieldValidates())
            {
                _memoryMapService.SetParam<CpxSim1CardPin>(config, _simCard1Pin.Value);
            }
            // On dual-SIM devices, this writes the backup SIM flag, the second PIN and the test
            // period. The period is written even when the test checkbox is unchecked.
            if (Support.DualSim)
            {
                // CpxGlobalOptions is read again later for the WWW server lock, instead of reusing
                // this instance.
                var cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
                cpxGlobalOptions.IsDualSimEnable = _isDualSim.Checked;
                _memoryMapService.SetParam(config, cpxGlobalOptions);
                if (!validates || _simCard2Pin.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxSim2CardPin>(config, _simCard2Pin.Value);
                }

                _memoryMapService.SetParam<CpxTestInactiveSimCard>(config, (uint)(_testInactiveSimCardEveryPeriod.Value).HoursToTenMiliseconds());
            }

            if (Support.WirelessDevice)
            {
                // The value is in hours because the combo's custom type is HOUR, and it is then
                // converted to ten-millisecond units.
                var lossOfWirelessDevicesTimeToDetectedValue = _lossOfWirelessDevicesTimeToDetect.SelectedValueInCustomValueType.Value;
                _memoryMapService.SetParam<CpxTimeToDetectLossOfWirelessDevice>(config, 
                    ((uint)lossOfWirelessDevicesTimeToDetectedValue.HoursToTenMiliseconds()));
                _memoryMapService.SetParam<CpxLossOfWirelessDeviceRepeatEvery>(config, (uint)(_lossOfWirelessDevicesRepeatEvery.Value.HoursToTenMiliseconds()));
            }

            var restrictions = _memoryMapService.GetParam<CpxRestrictions>(config);
            // Remote management is written from CheckedObservable, and the other restriction bits
            // are kept from the stored parameter.
            restrictions.IsAllowUsersRemoteManagement = _isUsersRemoteManagementEnable.CheckedObservable;
            _memoryMapService.SetParam(config, restrictions);
            // Photo server, network and APN parameters are written only on photo-server devices.
            if (Support.PhotoServer)
            {
                if (!validates || _ethernetPhotoServerAddress.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxEthernetPhotoServerAddress>(config, _isEthernetPhotoServer.Checked ? _ethernetPhotoServerAddress.Value : string.Empty);
                }
                if (!validates || _ethernetPhotoServerPortNumber.FieldValidates())
                {
                    // A port that is empty is written as empty. Otherwise it is normalised through
                    // long.TryParse; text that is not numeric, possible when validates is false, is
                    // written as entered.
                    _memoryMapService.SetParam<CpxEthernetPhotoServerPort>(config, _ethernetPhotoServerPortNumber.Value.NormalizePort());
                }
                if (!validates || _sim1PhotoServerAddress.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxSim1PhotoServerAddress>(config, _isCellularNetworkPhotoServer.Checked ? _sim1PhotoServerAddress.Value : string.Empty);
                }
                if (!validates || _sim1PhotoServerPortNumber.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxSim1PhotoServerPort>(config, _sim1PhotoServerPortNumber.Value.NormalizePort());
                }
                if (!validates || _sim2PhotoServerAddress.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxSim2PhotoServerAddress>(config, _sim2PhotoServerAddress.Value);
                }
                if (!validates || _sim2PhotoServerPortNumber.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxSim2PhotoServerPort>(config, _sim2PhotoServerPortNumber.Value.NormalizePort());
                }
                // With DHCP, the address, mask, gate and both DNS fields are all written as empty
                // strings.
                bool isDhcp = IpUtils.IsDhcp((IpType)_networkParameterIP.SelectedItem);
                if (!validates || _networkParameterAddress.FieldValidates())
                {
                    _memoryMapService.SetParam<CpxEthernetNetworkParametersAddress>(config, isDhcp ? "" : _networkParameterAddress.Value);
                }
                _memoryMapService.SetParam<CpxEthernetNetworkParametersMask>(config, isDhcp ? "" : _networkParameterMask.Value);
                _memoryMapService.SetParam<CpxEthernetNetworkParametersGate>(config, isDhcp ? "" : _networkParameterGate.Value);
                _memoryMapService.SetParam<CpxEthernetNetworkParametersDns1>(config, isDhcp ? "" : _networkParameterDns1.Value);
                _memoryMapService.SetParam<CpxEthernetNetworkParametersDns2>(config, isDhcp ? "" : _networkParameterDns2.Value);
                // APN name and user ID are written from ObservableValue, and passwords from Value.
                _memoryMapService.SetParam<CpxPrimaryNameApn>(config, _primaryApnName.ObservableValue);
                _memoryMapService.SetParam<CpxPrimaryUseIdApn>(config, _primaryApnUserId.ObservableValue);
                _memoryMapService.SetParam<CpxPrimaryUserPasswordApn>(config, _primaryApnUserPassword.Value);
                // The backup APN is written only when the current context, not the given device,
                // reports dual SIM support.
                if (_context.CurrentContext.Properties.Support.DualSim)
                {
                    _memoryMapService.SetParam<CpxBackupNameApn>(config, _backupApnName.ObservableValue);
                    _memoryMapService.SetParam<CpxBackupUseIdApn>(config, _backupApnUserId.ObservableValue);
                    _memoryMapService.SetParam<CpxBackupUserPasswordApn>(config, _backupApnUserPassword.Value);
                }
            }
            // Chirp delays are converted from milliseconds to ten-millisecond units and cast to
            // uint.
            var delayBetweenChirpsValue = _delayBetweenSignals.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxChirpOptionsDelayBetweenSignals>(config, ((uint)delayBetweenChirpsValue.MilisecondsToTenMiliseconds()));
            var chirpDurationValue = _signalDuration.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxChirpOptionsSignalDuration>(config, 
                ((uint)chirpDurationValue.MilisecondsToTenMiliseconds()));
            // The assistant builds the GSM watchdog parameter from the checkbox, the inactivity
            // time and the reset option.
            var cpxWatchdogSettingsParam = WatchdogAssistant.GetWatchdogParams<CpxWatchdogSettingsParam,
                CpxWatchdogTimeoutParam, CpxWatchdogOptionsParam>(WatchdogType.Gsm, 
                _isGsmWatchdog, _gsmReactAfterInactivityTime, _gsmResetDevice);
            _memoryMapService.SetParam(config, cpxWatchdogSettingsParam);
            var reportPowerFailureLongerThanValue = _reportPowerFailureLongerThan.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<CpxDetectionPowerFailureAfterTime>(config, ((uint)reportPowerFailureLongerThanValue.SecondsToTenMiliseconds()));
            if (!validates || _serviceCode.FieldValidates())
            {
                _memoryMapService.SetParam<CpxServiceCode>(config, _serviceCode.Value);
            }
            if (!validates || _intallerCode.FieldValidates())
            {
                _memoryMapService.SetParam<CpxInstallerCode>(config, _intallerCode.Value);
            }
            // Written inverted. A checked WWW lock stores IsEmbeddedHttpServer as false.
            if (Support.Locks.Contains(LockType.EmbeddedWWWServer))
            {
                var globalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
                globalOptions.IsEmbeddedHttpServer = !_embeddedWWWServer.Checked;
                _memoryMapService.SetParam(config, globalOptions);
            }
            
            // Read-modify-write of system options. The non-wired arming confirmation is written
            // first, and the wired block overwrites the same flag when wired keypads are
            // supported.
            var systemOptions = _memoryMapService.GetParam<CpxSystemOptions>(config);
            systemOptions.IsRequestArmingConfirmationInCaseOfFailure = _isRequestArmingConfirmationInCaseOfFailure.Checked;
            if (Support.QuickArming)
            {
                systemOptions.IsAllowQuickArmingWithoutUserAuthorization = _isAllowQuickArmingWithoutUserAuthorization.Checked;
            }
            if (Support.WiredKeypad)
            {
                systemOptions.IsShowFailuresHistoryWithSystemDiode = 
                    _showFailuresHistoryWithSystemDiode.Checked;
                systemOptions.IsIgnoreAtsFailure = 
                    _ignoreAtsFailure.Checked;
                systemOptions.IsRequestArmingConfirmationInCaseOfFailure = 
                    _requestArmingConfirmationInCaseOfFailure.Checked;
                systemOptions.IsAccessToAlarmAndFaultMemoryRequiresAuthorization = 
                    _accessToAlarmAndFaultMemoryRequiresAuthorization.Checked;
                systemOptions.IsAlarmsAndInputsInterlockingStatesAreNotDisplayed = 
                    _alarmsAndInputsInterlockingStatesAreNotDisplayed.Checked;
                systemOptions.IsTemporaryKeyboardLockAfterThreeAccessFailures = 
                    _temporaryKeyboardLockAfterThreeAccessFailures.Checked;
            }
            if (Support.UseDuressCode)
            {
                systemOptions.IsUseDuressCode = _useDuressCode.Checked;
            }
            if (Support.PartitionArmingModeInsteadInputsInterlockingStates)
            {
                systemOptions.IsShowPartitionArmingModeInsteadOfInputsInterlockingStates = 
                    _showPartitionArmingModeInsteadOfInputsInterlockingStates.Checked;
            }
            if (Support.PreventArming)
            {
                systemOptions.IsPreventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged = 
                    _preventArmingUsingWiredKeypadWhenInputsAreAlarmingOrSabotaged.Checked;
            }
            if (Support.Locks.Contains(LockType.Premises))
            {
                systemOptions.IsPremisesLock = _isPremisesLock.Checked;
            }
            if (Support.Locks.Contains(LockType.DefaultsRestoral))
            {
                systemOptions.IsDefaultsRestoralLock = _isDefaultsRestoralLock.Checked;
            }
            // INACTIVE gives false, and every other selected delay gives true. The cast expects
            // SelectedItem to be a TimeElement.
            systemOptions.IsAfterDisarmingDisableAlarmHistoryNotification = !((TimeElement)_alarmHistoryNotificationDisablingDelay.SelectedItem == TimeElement.INACTIVE);
            _memoryMapService.SetParam(config, systemOptions);
            if (Support.Locks.Contains(LockType.CommunicationParameters))
            {
                var cpxCommunicationParametersLock = _memoryMapService.GetParam<CpxCommunicationParametersLock>(config);
                cpxCommunicationParametersLock.IsLock = _isCommunicationParametersLock.Checked;
                _memoryMapService.SetParam(config, cpxCommunicationParametersLock);
            }
            if (Support.AccessCodeLength)
            {
                // The length fits a byte because the control limits it to 4 to 7.
                _memoryMapService.SetParam<CpxUserCodeLength>(config, (byte)_accessCodeLength.Value);
            }
            if (Support.AlarmHistoryNotificationDisabling)
            {
                // The delay is written in ten-millisecond units converted from seconds, only when
                // the device supports disabling alarm history notification.
                var alarmHistoryNotificationDisablingDelayValue = _alarmHistoryNotificationDisablingDelay.SelectedValueInCustomValueType.Value;
                _memoryMapService.SetParam<CpxAlarmHistoryNotificationDisablingDelay>(config, 
                    ((uint)alarmHistoryNotificationDisablingDelayValue.SecondsToTenMiliseconds()));
            }
            // Logs that this page finished writing into the configuration.
            _logger.Info($"{this} updated context");
        }
    }
}
