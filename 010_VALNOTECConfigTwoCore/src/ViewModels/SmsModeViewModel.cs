/*
 * Edits the SMS-mode part of a device configuration: primary and backup server phone numbers, a
 * test-event period, a fast-event flag and, where the device supports it, a failed-attempt count.
 * The constructor builds and nests the list items, ties phone-number edits to the current SMS
 * channel object and subscribes to messenger messages. A new-configuration message loads the items
 * from the memory map, and UpdateContext writes them back to the config and the channel.
 * Validation, search and context updates only act while IsShown is true, and ViewAppearing picks
 * the SMS channel and decides which optional items are shown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using BrabeTia.MvvmApp.Extensions;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Reports itself to the messenger-driven flows as the SMS channel through ChannelType, and
    /// IsShown decides whether it takes part in them.
    /// </summary>
    public class SmsModeViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
    {
        /// <summary>
        /// The two top-level groups the screen shows and search walks through; the header items and
        /// settings below are nested into them by InitializeGroups.
        /// </summary>
        private GroupListItemModel _serverGroup;
        private GroupListItemModel _connectionGroup;

        private readonly HeaderListItemModel _primaryServerGroup;
        private readonly PhoneNumberListItemModel _primaryServerPhoneNumber;
        private readonly HeaderListItemModel _backupServerGroup;
        private readonly PhoneNumberListItemModel _backupServerPhoneNumber;
        private readonly SliderListItemModel _smsModeAfterFailedConnectionAttempts;
        private readonly ComboBoxTimeItemModel _testEventsPeriod;
        private readonly CheckableListItemModel _isFastEventMode;

        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        public GroupListItemModel ServerGroup
        {
            get => _serverGroup;
            set => SetProperty(ref _serverGroup, value);
        }

        public GroupListItemModel ConnectionGroup
        {
            get => _connectionGroup;
            set => SetProperty(ref _connectionGroup, value);
        }


        /// <summary>
        /// The SMS monitoring channel that phone-number edits are written into; until ViewAppearing
        /// or UpdateContext replaces it, it is the empty channel made in the constructor.
        /// </summary>
        private SmsModeChannel _channel;


        /// <summary>
        /// Set from outside; while false, Search, Validate and UpdateContext return without doing
        /// anything.
        /// </summary>
        public bool IsShown { get; set; }
        public ChannelType ChannelType => ChannelType.Sms;

        public SmsModeViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _serverGroup = new GroupListItemModel { Text = Resource.Server };
            _connectionGroup = new GroupListItemModel { Text = Resource.Connection };
            _primaryServerGroup = new HeaderListItemModel { Text = Resource.PrimaryServer };

            // The argument 15 is passed to both phone-number items alike; the backup item starts
            // hidden in its own settings, while ViewAppearing controls the visibility of its
            // header group.
            _primaryServerPhoneNumber = new PhoneNumberListItemModel(15)
            {
                Text = Resource.PhoneNumber,
                ErrorMessage = Resource.InvalidDataFormat
            };
            _backupServerGroup = new HeaderListItemModel { Text = Resource.BackupServer };

            _backupServerPhoneNumber = new PhoneNumberListItemModel(15)
            {
                Text = Resource.PhoneNumber,
                ErrorMessage = Resource.InvalidDataFormat,
                IsVisible = false
            };

            _smsModeAfterFailedConnectionAttempts = new SliderListItemModel
            {
                Text = Resource.SmsModeAfterFailedConnectionAttempts,
                Min = 1,
                Max = 100
            };
            // The list mixes presets with CUSTOM, whose value comes from the numeric selector
            // below, bounded to 1 to ushort.MaxValue and shown in minutes.
            _testEventsPeriod = new ComboBoxTimeItemModel
            {
                Text = Resource.TestEventsPeriod,
                ComboBoxItems = new List<object>
                {
                    TimeElement.INACTIVE,
                    TimeElement.MIN_10,
                    TimeElement.HOUR_8,
                    TimeElement.HOUR_12,
                    TimeElement.HOUR_24,
                    TimeElement.MIN_30,
                    TimeElement.HOUR_1,
                    TimeElement.HOUR_2,
                    TimeElement.HOUR_3,
                    TimeElement.HOUR_4,
                    TimeElement.HOUR_6,
                    TimeElement.HOUR_11,
                    TimeElement.HOUR_15,
                    TimeElement.DAY_7,
                    TimeElement.CUSTOM
                },
                CustomValueSelector = new NumericListItemModel
                {
                    Text = Resource.Period,
                    Min = 1,
                    Max = ushort.MaxValue,
                    Sufix = Resource.UnitMinuteSufix
                },
                CustomValueType = TimeValue.TimeType.MIN
            };
            _isFastEventMode = new CheckableListItemModel { Text = Resource.FastEventMode };
            
            // The services are stored before InitializeGroups runs because that method reads
            // _context.CurrentContext to decide whether the slider is added.
            _memoryMapService = memoryMapService;
            _context = context;

            Title = Resource.SmsMode;

            _channel = new SmsModeChannel();

            InitializeGroups();
            AddActions();

            // The tokens are kept in the base class list; each message type goes to its own
            // private handler below.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
        }

        /// <summary>
        /// Adds one result group, titled with this screen's title, holding any matches from both
        /// top-level groups; nothing is added while the screen is not shown.
        /// </summary>
        private void Search(SearchMessage message)
        {
            if (IsShown)
            {
                var searchedGroup = new SearchedElementsGroup
                {
                    Header = Title
                };

                this.AddGroup(_serverGroup, searchedGroup, message.SearchText);
                this.AddGroup(_connectionGroup, searchedGroup, message.SearchText);

                message.SearchElementsGroups.Add(searchedGroup);
            }
        }

        /// <summary>
        /// Swaps in Functions.IsPhoneNumber just for these two checks and then puts
        /// IsPhoneNumberEmptyable back, so the editing screen keeps the emptyable rule between
        /// validations. The labels are built from the same template with {0} replaced by 1 and 2.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            if (IsShown)
            {
                _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;
                _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;

                message.AddIfWrong(_primaryServerPhoneNumber, $"{Resource.SmsMode} -> {Resource.SimCardPinTemplate.Replace("{0}", "1")}", this);

                message.AddIfWrong(_backupServerPhoneNumber, $"{Resource.SmsMode} -> {Resource.SimCardPinTemplate.Replace("{0}", "2")}", this);

                _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
                _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
            }
        }

        /// <summary>
        /// Reads the observed device each time the screen appears, so visibility and header texts
        /// follow its current channels and SIM setup.
        /// </summary>
        public override void ViewAppearing()
        {
            // SingleOrDefault throws if the device has more than one SMS channel; a device with
            // none gets an empty channel, which the phone-number actions then write to.
            _channel = (SmsModeChannel) _context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type.Equals(ChannelType.Sms)) ?? new SmsModeChannel();
            
            // Fast event mode is shown only when the device has at least one channel other than
            // SMS; an SMS-only device hides it.
            var isAnyMonitoringChannel = _context.ObservableDevice.MonitoringChannels.Any(ch => !ch.Type.Equals(ChannelType.Sms));

            _isFastEventMode.IsVisible = isAnyMonitoringChannel;

            var isDualSim = _context.ObservableDevice.IsDualSim;
            var contains = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type.Equals(ChannelType.CellularNetwork));

            // The backup number needs both a dual-SIM device and a cellular network channel;
            // either missing hides the whole backup group.
            _backupServerGroup.IsVisible = isDualSim && contains;

            // In the dual-SIM branch the headers name SIM1 and SIM2; in the other branch the
            // condition is false, so {0} is replaced with an empty string in the primary and
            // backup templates.
            if (isDualSim)
            {
                _primaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM1 : string.Empty);
                _backupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM2 : string.Empty);
            }
            else
            {
                _primaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM1})" : string.Empty);
                _backupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM1})" : string.Empty);
            }

            // The slider is shown only when the device supports the setting and has a cellular
            // network channel.
            _smsModeAfterFailedConnectionAttempts.IsVisible = _context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts && contains;
        }

        /// <summary>
        /// Loads every item from the current context's config whenever a new configuration is
        /// announced; the message itself is not read.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            var newConfig = _context.CurrentContext.Config;

            _primaryServerPhoneNumber.Value = _memoryMapService.GetParam<CpxPrimaryServerPhoneNumber>(newConfig).Value;
            _backupServerPhoneNumber.Value = _memoryMapService.GetParam<CpxBackupServerPhoneNumber>(newConfig).Value;

            var cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(newConfig);
            _isFastEventMode.Checked = cpxGlobalOptions.IsSendSMSImmediately;

            var minutes = Converters.TenMilisecondsToMinutes(_memoryMapService.GetParam<CpxSmsTestPeriod>(newConfig).Value);

            // A stored period that converts to the default of zero minutes selects INACTIVE
            // directly instead of going through LoadValueFrom.
            if (minutes.Equals(default))
            {
                _testEventsPeriod.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _testEventsPeriod.LoadValueFrom(minutes);
            }

            // The failed-attempt count is read only on devices that support it, so the slider
            // keeps its previous value otherwise.
            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                var param = _memoryMapService.GetParam<CpxSmsModeAfterUnsuccessulgAttempts>(newConfig);
                _smsModeAfterFailedConnectionAttempts.Value = param.Value;
            }

        }

        /// <summary>
        /// The lambdas read _channel when they run, not when they are made, so each edit goes into
        /// whatever channel was assigned last.
        /// </summary>
        private void AddActions()
        {
            _primaryServerPhoneNumber.ChangeStateAction = () => _channel.PrimaryServer.PhoneNumber = _primaryServerPhoneNumber.Value;
            _backupServerPhoneNumber.ChangeStateAction = () => _channel.BackupServer.PhoneNumber = _backupServerPhoneNumber.Value;
        }

        private void InitializeGroups()
        {
            _primaryServerGroup.Items = new List<ListItemModel>
            {
                _primaryServerPhoneNumber
            };

            _backupServerGroup.Items = new List<ListItemModel>
            {
                _backupServerPhoneNumber
            };

            ServerGroup.Items = new List<ListItemModel>
            {
                _primaryServerGroup,
                _backupServerGroup
            };

            ConnectionGroup.Items = new List<ListItemModel>
            {
                _testEventsPeriod, _isFastEventMode
            };

            // This support check runs once, at construction; a later context with different
            // support does not add or remove the slider from the group.
            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                ConnectionGroup.Items.Add(_smsModeAfterFailedConnectionAttempts);
            }
        }

        #region [ IContextUdater ]

        /// <summary>
        /// Writes the screen's values into the given device's config; with validates false the
        /// phone-number checks are skipped and both numbers are written regardless.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!IsShown)
            {
                return;
            }

            // The channel is read again here because the device's channel list may have changed
            // since the screen last appeared; a device with no SMS channel gets an empty one.
            _channel = (SmsModeChannel) _context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type.Equals(ChannelType.Sms)) ?? new SmsModeChannel();

            var config = device.Config;

            _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;
            _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;

            // Unlike ViewAppearing, this checks for an SMS channel; without one both numbers are
            // written as empty strings whatever the fields hold.
            var isAnyMonitoringChannel = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type.Equals(ChannelType.Sms));

            var primaryServer = isAnyMonitoringChannel ? _primaryServerPhoneNumber.Value : string.Empty;
            if (!validates || _primaryServerPhoneNumber.FieldValidates())
            {
                _memoryMapService.SetParam<CpxPrimaryServerPhoneNumber>(config, primaryServer);
                _channel.PrimaryServer.PhoneNumber = primaryServer;
            }

            var backupServer = isAnyMonitoringChannel ? _backupServerPhoneNumber.Value : string.Empty;

            if (!validates || _backupServerPhoneNumber.FieldValidates())
            {
                // On a dual-SIM device with no cellular network channel the backup gets the
                // primary's number, e.g. a primary of "111" makes the backup "111" too. This copy
                // happens only when the backup field passes its own check, or when checks are off.
                if (_context.ObservableDevice.IsDualSim &&
                    _context.ObservableDevice.MonitoringChannels.All(e => !e.Type.Equals(ChannelType.CellularNetwork)))
                {
                    backupServer = primaryServer;
                }

                _memoryMapService.SetParam<CpxBackupServerPhoneNumber>(config, backupServer);
                _channel.BackupServer.PhoneNumber = backupServer;
            }

            // Restores the emptyable rule that the fields use while editing, after the checks
            // above ran with the other rule.
            _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
            _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;

            // Reads the current global options and writes the same object back, with
            // IsSendSMSImmediately as the only field this code changes.
            var cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
            cpxGlobalOptions.IsSendSMSImmediately = _isFastEventMode.Checked;
            _memoryMapService.SetParam(config, cpxGlobalOptions);

            // The selected period is taken in the custom value type, minutes, and converted back
            // to the unit the test-period parameter is stored in.
            var milisecodns = Converters.MinutesToTenMiliseconds((long) _testEventsPeriod.SelectedValueInCustomValueType.Value);
            
            _memoryMapService.SetParam<CpxSmsTestPeriod>(config, milisecodns);

            if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
            {
                _memoryMapService.SetParam<CpxSmsModeAfterUnsuccessulgAttempts>(config, _smsModeAfterFailedConnectionAttempts.Value);
            }

            _logger.Info($"{this} updated context");
        }

        #endregion

        #region [ IChannelDisabler ]

        /// <summary>
        /// A null ChannelsToClear list compares as not equal to true, so nothing is cleared.
        /// </summary>
        private void ClearChannelFromMap(ClearChannelFromMapMessage message)
        {
            if (message.ChannelsToClear?.Contains(ChannelType) == true)
            {
                ClearChannelFromMap(message.Device);
            }
        }

        /// <summary>
        /// Zeroes the SMS priority and empties both server numbers in the config; the test period,
        /// global options, list items and _channel are left as they are.
        /// </summary>
        private void ClearChannelFromMap(IDevice device)
        {
            _memoryMapService.SetParam<CpxSmsPriority>(device.Config, 0);
            _memoryMapService.SetParam<CpxPrimaryServerPhoneNumber>(device.Config, string.Empty);
            _memoryMapService.SetParam<CpxBackupServerPhoneNumber>(device.Config, string.Empty);
        }

        #endregion

    }
}
