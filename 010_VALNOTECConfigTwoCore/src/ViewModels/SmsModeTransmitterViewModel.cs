/*
 * Moves the SMS-mode transmitter settings (server phone numbers, test event period, fast event
 * mode and the failed-attempt threshold) between list-item models, the device's SMS monitoring
 * channel object and the memory-map config. Messenger messages drive most of it: a new
 * configuration loads values from the config, and validation, search and channel-clearing requests
 * are answered here. UpdateContext writes the items back. ViewAppearing refreshes the SMS channel
 * reference and sets visibility and labels from the device's channel list and SIM layout. IsShown
 * gates search, validation and writing back, but not loading or clearing.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Helpers.Cores;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages;
using System.Collections.Generic;
using System.Linq;
using Resource = GaltaLio.Resources.Resource;
using TransmitterGlobalOptions = GaltaLio.Domain.MemoryMap.TransmitterGlobalOptions;
using ConnectionChannel = GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes.SmsModeChannel;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
  public class SmsModeTransmitterViewModel : BaseViewModel, IConnectionChannel, IContextUpdater
  {
    #region Fields

    /// <summary>
    /// Top-level group holding the primary and backup headers, each of which wraps one phone number
    /// item (see InitializeGroups).
    /// </summary>
    private GroupListItemModel _serverGroup;
    private readonly HeaderListItemModel _primaryServerGroup;
    private GroupListItemModel _connectionGroup;

    private readonly PhoneNumberListItemModel _primaryServerPhoneNumber;
    private readonly SliderListItemModel _smsModeAfterFailedConnectionAttempts;
    private readonly ComboBoxTimeItemModel _testEventsPeriod;
    private readonly CheckableListItemModel _isFastEventMode;
    private readonly HeaderListItemModel _backupServerGroup;
    private readonly PhoneNumberListItemModel _backupServerPhoneNumber;

    /// <summary>
    /// Target of live phone number edits. It is null whenever the device has no SMS monitoring
    /// channel, and every write to it is guarded for that case.
    /// </summary>
    private ConnectionChannel _channel;

    private readonly IMemoryMapService _memoryMapService;
    private readonly IDataContext _context;

    #endregion Fields

    #region Properties

    public GroupListItemModel ServerGroup
    { get { return _serverGroup; } set { SetProperty(ref _serverGroup, value); } }

    public GroupListItemModel ConnectionGroup
    { get { return _connectionGroup; } set { SetProperty(ref _connectionGroup, value); } }


    /// <summary>
    /// Set from outside this class. When false, Search, Validate and UpdateContext return at once
    /// and leave the items and config untouched.
    /// </summary>
    public bool IsShown { get; set; }

    public ChannelType ChannelType => ChannelType.Sms;

    #endregion Properties

    #region Constructors

    public SmsModeTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context)
    {
      _serverGroup = new GroupListItemModel
      {
        Text = Resource.Server,
      };
      _primaryServerGroup = new HeaderListItemModel
      {
        Text = Resource.PrimaryServer,
      };
      _connectionGroup = new GroupListItemModel { Text = Resource.Connection };

      // Both phone fields start with no ValueRegexAction. The strict check is set only inside
      // Validate and UpdateContext, and those calls leave IsPhoneNumberEmptyable in place.
      _primaryServerPhoneNumber = new PhoneNumberListItemModel(15)
      {
        Text = Resource.PhoneNumber,
        ErrorMessage = Resource.InvalidDataFormat,
        
      };
      _smsModeAfterFailedConnectionAttempts = new SliderListItemModel
      {
        Text = Resource.SmsModeAfterFailedConnectionAttempts,
        Min = 1,
        Max = 100,
      };

      // A stored period of zero maps to INACTIVE in Initialize. CUSTOM periods are entered in
      // minutes through CustomValueSelector, bounded 1 to 65535.
      _testEventsPeriod = new ComboBoxTimeItemModel
      {
        Text = Resource.TestEventsPeriod,
        ComboBoxItems = new List<object>()
        {
          TimeElement.INACTIVE,
          TimeElement.SEC_10,
          TimeElement.SEC_20,
          TimeElement.SEC_30,
          TimeElement.MIN_1,
          TimeElement.MIN_5,
          TimeElement.MIN_10,
          TimeElement.MIN_15,
          TimeElement.MIN_20,
          TimeElement.MIN_30,
          TimeElement.HOUR_1,
          TimeElement.HOUR_6,
          TimeElement.HOUR_10,
          TimeElement.DAY_1,
          TimeElement.CUSTOM,
        },
        CustomValueSelector = new NumericListItemModel
        {
          Text = Resource.Period,
          Min = 1,
          Max = 65535,
          Sufix = Resource.UnitMinuteSufix,
        },
        CustomValueType = TimeValue.TimeType.MIN,
      };

      _isFastEventMode = new CheckableListItemModel { Text = Resource.FastEventMode };

      _backupServerGroup = new HeaderListItemModel
      {
        Text = Resource.BackupServer,
      };

      _backupServerPhoneNumber = new PhoneNumberListItemModel(15)
      {
        Text = Resource.PhoneNumber,
        ErrorMessage = Resource.InvalidDataFormat,
        IsVisible = false,

      };

      // _context must be assigned before InitializeGroups runs, because that method reads
      // _context.CurrentContext.
      _memoryMapService = memoryMapService;
      _context = context;

      Title = Resource.SmsMode;

      _channel = new ConnectionChannel();

      // The support flag is read here only once, so whether the slider belongs to ConnectionGroup
      // is fixed for the life of this instance. Initialize and UpdateContext check the flag again
      // each time they run.
      InitializeGroups();
      AddActions();

      // Initialize is not gated by IsShown, so a new configuration always reloads the items even
      // while this channel is hidden.
      _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
      _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate));
      _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
      _subscriptionTokens.Add(_messenger.Subscribe<ClearChannelFromMapMessage>(ClearChannelFromMap));
    }

    #endregion Constructors

    #region Commands

    void Search(SearchMessage message)
    {
      if (!IsShown) return;

      // The group is appended to the message whatever AddGroup put into it, with the page Title as
      // its header.
      var group = new SearchedElementsGroup() { Header = Title };
      SearchAssistant.AddGroup(this, _serverGroup, group, message.SearchText);
      SearchAssistant.AddGroup(this, _connectionGroup, group, message.SearchText);

      message.SearchElementsGroups.Add(group);
    }

    private void Validate(ValidateMessage message)
    {
      if (!IsShown) return;

      // The phone fields are checked with Functions.IsPhoneNumber only for this call. Afterwards
      // they go back to IsPhoneNumberEmptyable, so editing between validations uses the other
      // check.
      _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;
      _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;

      ValidatorAssistant.AddIfWrong(message, _primaryServerPhoneNumber, $"{Resource.SmsMode} -> {Resource.SimCardPinTemplate.Replace("{0}", "1")}", this);
      ValidatorAssistant.AddIfWrong(message, _backupServerPhoneNumber, $"{Resource.SmsMode} -> {Resource.SimCardPinTemplate.Replace("{0}", "2")}", this);

      _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
      _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
    }

    public override void ViewAppearing()
    {
      // Re-read on every appearance, because the channel list can change between visits.
      // SingleOrDefault throws if two SMS channels exist.
      _channel = (ConnectionChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Sms);

      var haveOneChannelEthernetOrGprs = _context.ObservableDevice.MonitoringChannels.Any(ch => ch.Type != ChannelType.Sms);
      // Fast event mode is offered only when at least one channel other than SMS exists.
      _isFastEventMode.IsVisible = haveOneChannelEthernetOrGprs;

      var isDualSim = _context.ObservableDevice.IsDualSim;
      var haveGprsChannel = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.CellularNetwork);
      // The backup header is shown only on a dual-SIM device that also has a cellular network
      // channel.
      _backupServerGroup.IsVisible = isDualSim && haveGprsChannel;
      if (isDualSim)
      {
        // Inside this branch isDualSim is true, so the ternaries always pick SIM1 and SIM2. In the
        // else branch they always give the empty string.
        _primaryServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM1 : string.Empty);
        _backupServerGroup.Text = Resource.SIMServerTemplate.Replace("{0}", isDualSim ? Resource.SIM2 : string.Empty);
      }
      else
      {
        _primaryServerGroup.Text = Resource.PrimaryServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM1})" : string.Empty);
        _backupServerGroup.Text = Resource.BackupServerTemplate.Replace("{0}", isDualSim ? $"({Resource.SIM1})" : string.Empty);
      }

      // The slider is shown only when the device supports the setting and has a cellular network
      // channel.
      _smsModeAfterFailedConnectionAttempts.IsVisible = _context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts
        && haveGprsChannel;
    }

    void Initialize(NewConfigurationMessage message)
    {
      GaltaLio.Domain.MemoryMap.Config config = _context.CurrentContext.Config;

      _primaryServerPhoneNumber.Value = _memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.TransmitterPrimaryServerPhoneNumber>(config).Value;
      _backupServerPhoneNumber.Value = _memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.TransmitterBackupServerPhoneNumber>(config).Value;

      var deviceBehaviorParam = _memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.TransmitterGlobalOptions>(config);
      _isFastEventMode.Checked = deviceBehaviorParam.IsSendSMSImmediately;

      // A stored value of zero selects INACTIVE directly. Any other value is handed to
      // LoadValueFrom in minutes.
      var currentSmsTestPeriod = Converters.TenMilisecondsToMinutes(_memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.TransmitterSmsTestPeriod>(config).Value);
      if (currentSmsTestPeriod == 0)
      {
        _testEventsPeriod.SelectedItem = TimeElement.INACTIVE;
      }
      else
      {
        _testEventsPeriod.LoadValueFrom(currentSmsTestPeriod);
      }

      // Without support, the slider keeps whatever value it had, matching UpdateContext, which
      // then never writes it.
      if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
      {
        var smsModeAfterFailedConnectionAttempts = _memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.TransmitterSmsModeAfterFailedConnectionAttempts>(config);
        _smsModeAfterFailedConnectionAttempts.Value = smsModeAfterFailedConnectionAttempts.Value;
      }
    }

    private void AddActions()
    {
      // Edits are pushed to the current channel object immediately; these lambdas read _channel
      // when they run, so they follow reassignments made in ViewAppearing and UpdateContext, and
      // skip the write while no SMS channel exists.
      _primaryServerPhoneNumber.ChangeStateAction = () =>
      {
        if (_channel != null)
          _channel.PrimaryServer.PhoneNumber = _primaryServerPhoneNumber.Value;
      };

      _backupServerPhoneNumber.ChangeStateAction = () =>
      {
        if (_channel != null)
          _channel.BackupServer.PhoneNumber = _backupServerPhoneNumber.Value;
      };
    }

    #endregion

    #region Functions

    private void InitializeGroups()
    {
      // Each header wraps exactly one phone number item, and both headers sit under ServerGroup.
      _primaryServerGroup.Items = new List<ListItemModel>() { _primaryServerPhoneNumber };
      _backupServerGroup.Items = new List<ListItemModel>() { _backupServerPhoneNumber };

      ServerGroup.Items = new List<ListItemModel>() { _primaryServerGroup, _backupServerGroup };

      ConnectionGroup.Items = new List<ListItemModel>() { _testEventsPeriod, _isFastEventMode };
      if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
      {
        ConnectionGroup.Items.Add(_smsModeAfterFailedConnectionAttempts);
      }
    }

    public void UpdateContext(IDevice device, bool validates = true)
    {
      if (!IsShown)
        return;

      // SingleOrDefault gives null when no SMS channel exists, and throws if more than one does;
      // the writes to _channel.PrimaryServer and BackupServer below are skipped when it is null.
      _channel = (ConnectionChannel)_context.ObservableDevice.MonitoringChannels.SingleOrDefault(e => e.Type == ChannelType.Sms);

      GaltaLio.Domain.MemoryMap.Config config = device.Config;
      // Writing back uses the strict check for FieldValidates. It is restored to
      // IsPhoneNumberEmptyable further down, in the same way as Validate.
      _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;
      _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumber;

      // When no SMS channel exists, both numbers are written as empty strings. _channel is then
      // null too, so the channel writes are skipped.
      bool channelIsShown = _context.ObservableDevice.MonitoringChannels.Any(e => e.Type == ChannelType.Sms);

      string primaryServerPhoneNumber = channelIsShown ?
         _primaryServerPhoneNumber.Value : string.Empty;
      // With validates false the number is always written. Otherwise an invalid field leaves the
      // config's previous value in place. FieldValidates checks the field's own Value even when
      // the empty string is what will be written.
      if (!validates || ValidatorAssistant.FieldValidates(_primaryServerPhoneNumber))
      {
        _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterPrimaryServerPhoneNumber>(config,
          primaryServerPhoneNumber);

        if (_channel != null)
          _channel.PrimaryServer.PhoneNumber = primaryServerPhoneNumber;
      }

      string backupServerPhoneNumber = channelIsShown ?
        _backupServerPhoneNumber.Value : string.Empty;
      if (!validates || ValidatorAssistant.FieldValidates(_backupServerPhoneNumber))
      {
        // On a dual-SIM device with no cellular network channel, the backup number is replaced by
        // the primary one. For example, with channels {Sms}, primary "123" and backup field "456",
        // both config numbers become "123". This copy happens even if the primary block above
        // skipped its write.
        if (_context.ObservableDevice.IsDualSim)
        {
          bool gprsChannelIsShown = _context.ObservableDevice.MonitoringChannels.All(e => e.Type != ChannelType.CellularNetwork);
          if (gprsChannelIsShown)
          {
            backupServerPhoneNumber = primaryServerPhoneNumber;
          }
        }

        _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterBackupServerPhoneNumber>(config,
          backupServerPhoneNumber);

        if (_channel != null)
          _channel.BackupServer.PhoneNumber = backupServerPhoneNumber;
      }

      _primaryServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;
      _backupServerPhoneNumber.ValueRegexAction = Functions.IsPhoneNumberEmptyable;

      // Read-modify-write, so the other flags in the global options parameter keep their stored
      // values and only IsSendSMSImmediately changes.
      var deviceBehaviorParam = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
      deviceBehaviorParam.IsSendSMSImmediately = _isFastEventMode.Checked;
      _memoryMapService.SetParam(config, deviceBehaviorParam);

      { 
        // The selected period, in minutes, is converted back to the stored unit. This is the
        // reverse of the conversion in Initialize.
        long testSmsPeriod = Converters.MinutesToTenMiliseconds(_testEventsPeriod.SelectedValueInCustomValueType.Value);
        _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterSmsTestPeriod>(config, testSmsPeriod);
      }

      // Same support check as Initialize and InitializeGroups, so the parameter is written only on
      // devices that expose the slider.
      if (_context.CurrentContext.Properties.Support.SmsModeAfterFailedConnectionAttempts)
      {
        _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterSmsModeAfterFailedConnectionAttempts>(config, _smsModeAfterFailedConnectionAttempts.Value);
      }

      _logger.Info($"{this} updated context");
    }

    private void ClearChannelFromMap(ClearChannelFromMapMessage message)
    {
      // A null ChannelsToClear list, or one without Sms, clears nothing. This path is not gated by
      // IsShown.
      if (message.ChannelsToClear?.Contains(ChannelType) is true)
        ClearChannelFromMap(message.Device);
    }

    private void ClearChannelFromMap(IDevice device)
    {
      // Only the SMS priority and both phone numbers are reset. The test period and the global
      // options keep their stored values.
      _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterSmsPriority>(device.Config, 0);
      _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterPrimaryServerPhoneNumber>(device.Config, string.Empty);
      _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.TransmitterBackupServerPhoneNumber>(device.Config, string.Empty);
    }
    #endregion Functions
  }
}
