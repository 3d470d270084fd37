/*
 * Defines bindable observable models for a device's partitions, wired inputs, wireless inputs and
 * keypads, and wired outputs. Each model copies its values from a domain interface in its
 * constructor and raises change notifications for the computed display properties whenever the
 * fields they depend on change. Clone turns a model back into a domain object through the matching
 * factory. Wireless inputs extend wired inputs and keypads extend wireless inputs, so shared
 * fields, sections and grouping live in the wired base. The static factory picks a device-specific
 * observable by testing the runtime type of the wireless device.
 */
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Snap.Packets;
using MvvmCross.ViewModels;
using IListItem = VALNOTEC.Config.Two.Core.Models.IListItem;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
  using GaltaLio.DataContext;
  using GaltaLio.Domain.Device;
  using GaltaLio.Domain.WirelessDevices;
  using GaltaLio.Factories;
  using GaltaLio.Interfaces;

  public class CpxPartitionObservable : MvxNotifyPropertyChanged, ICpxPartition, IPartitionDisplayer
  {
    #region Properties
    /// <summary>
    /// Zero-based index; the shown numbers and default names are built from it plus one.
    /// </summary>
    private short _id;
    private IList<ListItemPartitionModel> _partitionInfo;


    public short Id
    {
      get => _id;
      set
      {
        // Number and DisplayNameFull are computed from _id, so they are raised here by hand. They
        // are raised on every set, even when SetProperty finds the value unchanged.
        SetProperty(ref _id, value);
        RaisePropertyChanged(() => Number);
        RaisePropertyChanged(() => DisplayNameFull);
      }
    }

    public IList<ListItemPartitionModel> PartitionInfo { get { return _partitionInfo; } set { SetProperty(ref _partitionInfo, value); } }

    /// <summary>
    /// The cast is needed because short plus int yields int; Id 0 shows as 1.
    /// </summary>
    public short Number => (short) (Id + 1);

    private string _name;
    /// <summary>
    /// Both display properties read _name, so both are re-raised whenever the name is assigned.
    /// </summary>
    public string Name { get => _name; set { SetProperty(ref _name, value); RaisePropertyChanged(() => DisplayName); RaisePropertyChanged(() => DisplayNameFull); } }

    public string IconResourceName => "Home";

    /// <summary>
    /// A null, empty or whitespace-only name falls back to the default name for _id. Otherwise the
    /// name is returned as stored, untrimmed.
    /// </summary>
    public string DisplayName => !string.IsNullOrEmpty(_name?.Trim()) ? _name : CpxPartition.GetDefaultName(_id);

    /// <summary>
    /// For example, Id 2 with Name "Garage" gives "3. Garage".
    /// </summary>
    public string DisplayNameFull => $"{Number}. {DisplayName}";

    private bool _isDefault;
    public bool IsDefault { get => _isDefault; set => SetProperty(ref _isDefault, value); }
    public string DefaultText => Resource.ForNewDevicesAndUsers;
    private short _timeForExit;
    public short TimeForExit { get => _timeForExit; set => SetProperty(ref _timeForExit, value); }
    private short _alarmTime;
    public short AlarmTime { get => _alarmTime; set => SetProperty(ref _alarmTime, value); }
    private bool _isSoundSignallingOfTimeForEntry;
    public bool IsSoundSignallingOfTimeForEntry { get => _isSoundSignallingOfTimeForEntry; set => SetProperty(ref _isSoundSignallingOfTimeForEntry, value); }
    private bool _isSoundSignallingOfTimeForExit;
    public bool IsSoundSignallingOfTimeForExit { get => _isSoundSignallingOfTimeForExit; set => SetProperty(ref _isSoundSignallingOfTimeForExit, value); }
    private bool _isAutoArmingTime;
    public bool IsAutoArmingTime { get => _isAutoArmingTime; set => SetProperty(ref _isAutoArmingTime, value); }
    private TimeSpan _autoArmingTime;
    public TimeSpan AutoArmingTime { get => _autoArmingTime; set => SetProperty(ref _autoArmingTime, value); }
    private bool _isAutoDisarmingTime;
    public bool IsAutoDisarmingTime { get => _isAutoDisarmingTime; set => SetProperty(ref _isAutoDisarmingTime, value); }
    private TimeSpan _autoDisarmingTime;
    public TimeSpan AutoDisarmingTime { get => _autoDisarmingTime; set => SetProperty(ref _autoDisarmingTime, value); }

    #endregion

    public CpxPartitionObservable() : base() { }

    /// <summary>
    /// Copies every interface value except PartitionInfo, which stays null. A null partition throws
    /// on the first read.
    /// </summary>
    public CpxPartitionObservable(ICpxPartition partition)
      : base()
    {
      Id = partition.Id;
      Name = partition.Name.StringClone();
      IsDefault = partition.IsDefault;
      TimeForExit = partition.TimeForExit;
      AlarmTime = partition.AlarmTime;
      IsSoundSignallingOfTimeForEntry = partition.IsSoundSignallingOfTimeForEntry;
      IsSoundSignallingOfTimeForExit = partition.IsSoundSignallingOfTimeForExit;
      IsAutoArmingTime = partition.IsAutoArmingTime;
      AutoArmingTime = partition.AutoArmingTime;
      IsAutoDisarmingTime = partition.IsAutoDisarmingTime;
      AutoDisarmingTime = partition.AutoDisarmingTime;
    }

    public override string ToString() => DisplayNameFull;

    /// <summary>
    /// Produces a domain partition from this observable's current values through the factory.
    /// </summary>
    public object Clone() => PartitionFactory.GetPartition(this);
  }

  public class CpxWiredInputObservable : MvxNotifyPropertyChanged, ICpxInput, IPartitionDisplayer, IGroupedModel
  {
    #region Properties

    private short _id;
    private string _name;
    private InputMode _mode;
    private InputResponseType _responseType;
    private bool _isInterlocking;
    private byte _interlockingDisruptions;
    private uint _sensitivity;
    private bool _isInterlockingPermanent;
    private bool _isInterlockingAfterTimeForExit;
    private uint _delay;
    private bool _isAlarmAfterTimeForExit;
    private bool _isIgnoreDuringArming;
    private bool _isChime;
    private IDictionary<short, bool> _partitions;
    private IList<ListItemPartitionModel> _partitionInfo;
    private bool _isLocked;

    /// <summary>
    /// Resolved only in the parameterless constructor, which the copying constructor chains to;
    /// SupportNamedLines reads it.
    /// </summary>
    protected readonly IDataContext _context;

    public short Id
    {
      get => _id;
      set
      {
        SetProperty(ref _id, value);
        RaisePropertyChanged(() => DisplayName);
        RaisePropertyChanged(() => DisplayNameWithNumber);
      }
    }

    public string Name
    {
      get => _name;
      set
      {
        SetProperty(ref _name, value);
        RaisePropertyChanged(() => DisplayName);
        RaisePropertyChanged(() => DisplayNameWithNumber);
      }
    }

    public InputMode Mode { get => _mode; set { SetProperty(ref _mode, value); RaisePropertyChanged(() => DisplayMode); } }

    public string DisplayMode
    {
      get
      {
        // Starts from the enum's description text. Four-wire mode adds a half marker: Id 0 to 7
        // gives " A" and Id 8 or more gives " B". The Id setter does not re-raise this property.
        var result = _mode.EnumDescriptionToString();
        if (Mode == InputMode.FourW)
          result += Id < 8 ? " A" : " B";
        return result;
      }
    }

    /// <summary>
    /// ResponseTypeInfo depends on both the response type and Delay, so both setters re-raise it.
    /// </summary>
    public InputResponseType ResponseType { get => _responseType; set { SetProperty(ref _responseType, value); RaisePropertyChanged(() => ResponseTypeInfo); } }

    public bool IsInterlocking { get => _isInterlocking; set => SetProperty(ref _isInterlocking, value); }
    public byte InterlockingDisruptions { get => _interlockingDisruptions; set => SetProperty(ref _interlockingDisruptions, value); }
    public uint Sensitivity { get => _sensitivity; set => SetProperty(ref _sensitivity, value); }
    public bool IsInterlockingPermanent { get => _isInterlockingPermanent; set => SetProperty(ref _isInterlockingPermanent, value); }
    public bool IsInterlockingAfterTimeForExit { get => _isInterlockingAfterTimeForExit; set => SetProperty(ref _isInterlockingAfterTimeForExit, value); }
    public uint Delay { get => _delay; set { SetProperty(ref _delay, value); RaisePropertyChanged(() => ResponseTypeInfo); } }
    public bool IsAlarmAfterTimeForExit { get => _isAlarmAfterTimeForExit; set => SetProperty(ref _isAlarmAfterTimeForExit, value); }
    public bool IsIgnoreDuringArming { get => _isIgnoreDuringArming; set => SetProperty(ref _isIgnoreDuringArming, value); }
    public bool IsChime { get => _isChime; set => SetProperty(ref _isChime, value); }
    public IDictionary<short, bool> Partitions { get => _partitions; set => SetProperty(ref _partitions, value); }

    public IList<ListItemPartitionModel> PartitionInfo { get => _partitionInfo; set => SetProperty(ref _partitionInfo, value); }

    public bool IsLocked { get => _isLocked; set => SetProperty(ref _isLocked, value); }

    /// <summary>
    /// False when no device context is current, so the numbering then falls back to plain digits.
    /// </summary>
    public bool SupportNamedLines => _context.CurrentContext != null && _context.CurrentContext.Properties.Support.NamedLines;

    public virtual string IconResourceName => nameof(MenuIcons.In);

    /// <summary>
    /// A blank name is replaced by the resource template filled with the one-based number, for
    /// example Id 4 gives the template with 5.
    /// </summary>
    public string DisplayName => !string.IsNullOrEmpty(Name?.Trim()) ? Name : string.Format(Resource.InputDefaultNameTemplate, Id + 1);

    /// <summary>
    /// With named lines, the one-based number is cast to the NamedLine enum and printed as that
    /// enum value's text. Otherwise the plain number is used.
    /// </summary>
    public string DisplayNameWithNumber => SupportNamedLines ? $"{(NamedLine) (Id + 1)}. {DisplayName}" : $"{Id + 1}. {DisplayName}";

    public override string ToString() => DisplayNameWithNumber;
    #endregion


    /// <summary>
    /// Holds at most one section per Type as long as entries are added only through
    /// AddOrUpdateSection.
    /// </summary>
    public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

    /// <summary>
    /// Each instance gets its own group object, placed in group 0.
    /// </summary>
    public ModelGroup Group { get; set; } = new ModelGroup
    {
      GroupId = 0,
      GroupTitle = GroupType.DevicesWithZones.EnumDescriptionToString()
    };

    /// <summary>
    /// Needs an IDataContext registered in the MvvmCross container before any input observable is
    /// built, including wireless ones.
    /// </summary>
    public CpxWiredInputObservable()
    {
      _context = Mvx.IoCProvider.Resolve<IDataContext>();
      Partitions = new Dictionary<short, bool>();
      SnapLSections = new List<SectionValue>();
    }
    /// <summary>
    /// Chaining to this() ensures the context and collections exist before the fields are copied.
    /// Partitions is copied into a new dictionary, so toggling partitions here leaves the source
    /// input's dictionary unchanged.
    /// </summary>
    public CpxWiredInputObservable(ICpxInput input)
      : this()
    {
      Id = input.Id;
      Name = input.Name.StringClone();
      Mode = input.Mode;
      ResponseType = input.ResponseType;
      IsInterlocking = input.IsInterlocking;
      InterlockingDisruptions = input.InterlockingDisruptions;
      Sensitivity = input.Sensitivity;
      IsInterlockingPermanent = input.IsInterlockingPermanent;
      IsInterlockingAfterTimeForExit = input.IsInterlockingAfterTimeForExit;
      Delay = input.Delay;
      IsAlarmAfterTimeForExit = input.IsAlarmAfterTimeForExit;
      IsIgnoreDuringArming = input.IsIgnoreDuringArming;
      IsChime = input.IsChime;
      Partitions = new Dictionary<short, bool>(input.Partitions);
    }

    #region ResponseType

    public string ResponseTypeInfo
    {
      get
      {
        // The enum's description attribute serves as a resource key for the localized name; the
        // delayed attribute decides whether a time is appended.
        var isDelayed = _responseType.GetAttributeDelayed();
        var responseType = Resource.ResourceManager.GetString(_responseType.GetAttributeDescription());
        var result = responseType;

        if (isDelayed)
        {
          // _delay is in seconds and split into whole minutes and leftover seconds, for example
          // 125 gives 2 and 5. A zero part becomes an empty string: 60 gives "1 min " plus
          // nothing, and 0 leaves both parts empty.
          var minutes = (int) Math.Floor(_delay / 60.0);
          var seconds = (int) (_delay % 60.0);
          var minutesStr = minutes > 0 ? $"{minutes} {Resource.UnitMinute} " : string.Empty;
          var secondsStr = seconds > 0 ? $"{seconds} {Resource.UnitSecond}" : string.Empty;

          result = string.Format(Resource.ResponseTypeDelayedTemplate, responseType, minutesStr, secondsStr);
        }

        return result;
      }
    }

    #endregion

    #region Methods
    public void AddOrUpdateSection(SectionValue section)
    {
      // Sections are matched by Type. An existing entry is updated in place through CopyFrom, so
      // its reference stays the same. Otherwise the given instance itself is stored.
      var exists = SnapLSections.Any(s => s.Type == section.Type);
      if (exists)
      {
        SnapLSections.First(s => s.Type == section.Type).CopyFrom(section);
      }
      else
      {
        SnapLSections.Add(section);
      }
    }

    /// <summary>
    /// Virtual so each subclass can return its own domain type through its own factory method.
    /// </summary>
    public virtual object Clone() => InputFactory.GetCpxWiredInput(this);
    #endregion
  }

  #region WirelessKeypadObservable

  public class WirelessKeypadObservable : WirelessInputObservable, IWirelessKeypad
  {
    #region Properties

    /// <summary>
    /// A public static, non-readonly value shared by every keypad instance.
    /// </summary>
    public static short UnassignedPartition = 255;

    public short[] UsedPartitions
    {
      get
      {
        // Returns an empty array when no partition is flagged true. Otherwise it returns the keys
        // flagged true, in the dictionary's enumeration order.
        if (!Partitions.Any(kv => kv.Value))
          return Array.Empty<short>();

        return Partitions.Where(kv => kv.Value)
          .Select(kv => kv.Key).ToArray();
      }
    }
    #endregion


    /// <summary>
    /// True only for KP4W observables and their subclasses; every other keypad is limited to a
    /// single partition.
    /// </summary>
    public bool SupportMultiPartitions => this is Devices.Keypads.KP4WObservable;

    public WirelessKeypadObservable() { }

    public WirelessKeypadObservable(WirelessInput input)
      : base(input)
    {
    }

    public override object Clone() => InputFactory.GetWirelessKeypad(this);
  }
  #endregion

  #region WirelessInputObservable

  public class WirelessInputObservable : CpxWiredInputObservable, IWirelessInput
  {
    #region Properties

    private WirelessDevice _wirelessDevice;
    private bool _signalAlarmWithLED;
    private bool _veryFrequentAlarms;
    private int _externalWiredDetector;

    public WirelessDevice WirelessDevice { get => _wirelessDevice; set => SetProperty(ref _wirelessDevice, value); }

    /// <summary>
    /// Hides rather than overrides the base property. Calls through a CpxWiredInputObservable
    /// reference, including the base DisplayNameWithNumber, still use the base text. Unlike the
    /// base version, the number prefix is included here. A blank Name requires WirelessDevice to be
    /// set, because the fallback text comes from the device.
    /// </summary>
    public new string DisplayName
    {
      get
      {
        var name = string.IsNullOrEmpty(Name?.Trim()) ? _wirelessDevice.ToString() : Name;
        return SupportNamedLines ? $"{(NamedLine) (Id + 1)}. {name}" : $"{Id + 1}. {name}";
      }
    }

    public bool SignalAlarmWithLED { get => _signalAlarmWithLED; set => SetProperty(ref _signalAlarmWithLED, value); }

    public bool VeryFrequentAlarms { get => _veryFrequentAlarms; set => SetProperty(ref _veryFrequentAlarms, value); }

    public int ExternalWiredDetector { get => _externalWiredDetector; set => SetProperty(ref _externalWiredDetector, value); }

    /// <summary>
    /// With no device assigned, the generic none icon is used instead of the device's own icon.
    /// </summary>
    public override string IconResourceName
    {
      get
      {
        if (WirelessDevice != null)
        {
          return WirelessDevice.IconResourceName;
        }

        return nameof(MenuIcons.NoneIcon);
      }
    }

    /// <summary>
    /// Both checks read the device's properties directly, so they require WirelessDevice to be
    /// non-null.
    /// </summary>
    public bool IsPircamDetector => _wirelessDevice.Type == WirelessDeviceType.MotionDetectorPircam;
    public bool IsOldTypeDetector => WirelessDevice.RadioType == RadioType.Radio433;

    #endregion

    #region Constructors
    /// <summary>
    /// Starts with no device and ExternalWiredDetector at -1 rather than 0.
    /// </summary>
    public WirelessInputObservable() : base()
    {
      WirelessDevice = null;
      ExternalWiredDetector = -1;
    }

    /// <summary>
    /// The base constructor copies the common input fields; only the wireless-specific values are
    /// copied here.
    /// </summary>
    public WirelessInputObservable(WirelessInput input)
      : base(input)
    {
      WirelessDevice = input.WirelessDevice;
      SignalAlarmWithLED = input.SignalAlarmWithLED;
      VeryFrequentAlarms = input.VeryFrequentAlarms;
      ExternalWiredDetector = input.ExternalWiredDetector;
    }
    #endregion

    /// <summary>
    /// Uses the hiding DisplayName, so the text already carries its number prefix.
    /// </summary>
    public override string ToString() => DisplayName;

    public override object Clone() => InputFactory.GetWirelessInput(this);
  }
  #endregion

  #region WirelessInputObservableFactory

  public static class WirelessInputObservableFactory
  {
    public static WirelessInputObservable GetWirelessInputObservable(WirelessInput input)
    {
      // Type patterns never match null, so an input without a device falls to the generic
      // observable. The first matching case wins.
      switch (input.WirelessDevice)
      {
        case GaltaLio.Domain.WirelessDevices.MotionDetectors.Models.Pir30MotionDetector _:
          return new Devices.Pir30Observable(input);
        case GaltaLio.Domain.WirelessDevices.MotionDetectors.Models.Pircam30MotionDetector _:
          return new Devices.Pircam30Observable(input);
        default:
          return new WirelessInputObservable(input);
      }
    }

    public static WirelessKeypadObservable GetWirelessKeypadObservable(WirelessInput input)
    {
      // Same selection as above for keypads; unknown or null keypad devices get the generic keypad
      // observable.
      switch (input.WirelessDevice)
      {
        case GaltaLio.Domain.WirelessDevices.Keypads.Models.Kp3wKeypad _:
          return new Devices.Keypads.KP3WObservable(input);
        case GaltaLio.Domain.WirelessDevices.Keypads.Models.Kp4wKeypad _:
          return new Devices.Keypads.KP4WObservable(input);
        default:
          return new WirelessKeypadObservable(input);
      }
    }
  }
  #endregion

  public class CpxWiredOutputObservable : MvxNotifyPropertyChanged, ICpxOutput, IPartitionDisplayer, IGroupedModel
  {
    #region Properties

    private ushort _id;
    private string _name;
    private OutputType _type;
    private uint _duration;
    private bool _isEmergencyButtonFire;
    private bool _isEmergencyButtonHelp;
    private bool _isEmergencyButtonPanic;
    private bool _isEmergencyButtonSilentAlarm;
    private bool _isBistable;
    private IDictionary<short, bool> _partitions;
    private IList<ListItemPartitionModel> _partitionInfo;
    /// <summary>
    /// Set only by the two-argument constructor and null after the parameterless one.
    /// </summary>
    private readonly IDevice _device;

    public virtual ushort Id
    {
      get => _id;
      set
      {
        SetProperty(ref _id, value);
        RaisePropertyChanged(() => DisplayName);
        RaisePropertyChanged(() => DisplayNameWithNumber);
      }
    }

    public string Name
    {
      get => _name;
      set
      {
        SetProperty(ref _name, value);
        RaisePropertyChanged(() => DisplayName);
        RaisePropertyChanged(() => DisplayNameWithNumber);
      }
    }

    public OutputType Type { get => _type; set => SetProperty(ref _type, value); }

    public uint Duration { get => _duration; set => SetProperty(ref _duration, value); }

    public bool IsEmergencyButtonFire { get => _isEmergencyButtonFire; set => SetProperty(ref _isEmergencyButtonFire, value); }
    public bool IsEmergencyButtonHelp { get => _isEmergencyButtonHelp; set => SetProperty(ref _isEmergencyButtonHelp, value); }
    public bool IsEmergencyButtonPanic { get => _isEmergencyButtonPanic; set => SetProperty(ref _isEmergencyButtonPanic, value); }
    public bool IsEmergencyButtonSilentAlarm { get => _isEmergencyButtonSilentAlarm; set => SetProperty(ref _isEmergencyButtonSilentAlarm, value); }

    public bool IsBistable { get => _isBistable; set => SetProperty(ref _isBistable, value); }

    public IDictionary<short, bool> Partitions { get => _partitions; set => SetProperty(ref _partitions, value); }

    public IList<ListItemPartitionModel> PartitionInfo { get => _partitionInfo; set => SetProperty(ref _partitionInfo, value); }

    public virtual string IconResourceName => nameof(MenuIcons.Out);

    /// <summary>
    /// With a blank name, the default text comes from the device. This requires _device to
    /// implement IOutputFormattingDevice, because the result of the as-cast is called without a
    /// null check.
    /// </summary>
    public virtual string DisplayName => !string.IsNullOrEmpty(Name?.Trim()) ? Name : (_device as IOutputFormattingDevice).FormatOutputName(this);

    public virtual string DisplayNameWithNumber => $"{Id + 1}. {DisplayName}";


    #endregion

    public override string ToString() => DisplayNameWithNumber;

    public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

    /// <summary>
    /// Starts in group 2; CheckIfDoesntContainZoneNumber may move this instance to group 3.
    /// </summary>
    public ModelGroup Group { get; set; } = new ModelGroup
    {
      GroupId = 2,
      GroupTitle = GroupType.WiredOutput.EnumDescriptionToString()
    };

    public CpxWiredOutputObservable()
    {
      Partitions = new Dictionary<short, bool>();
      SnapLSections = new List<SectionValue>();
    }

    /// <summary>
    /// Copies Partitions into a new dictionary and keeps the device reference for name formatting.
    /// The grouping is then adjusted from the device's capabilities.
    /// </summary>
    public CpxWiredOutputObservable(IDevice device, ICpxOutput output)
      : this()
    {
      Id = output.Id;
      Name = output.Name.StringClone();
      Type = output.Type;
      Duration = output.Duration;
      IsBistable = output.IsBistable;
      Partitions = new Dictionary<short, bool>(output.Partitions);
      IsEmergencyButtonFire = output.IsEmergencyButtonFire;
      IsEmergencyButtonHelp = output.IsEmergencyButtonHelp;
      IsEmergencyButtonPanic = output.IsEmergencyButtonPanic;
      IsEmergencyButtonSilentAlarm = output.IsEmergencyButtonSilentAlarm;
      _device = device;
      CheckIfDoesntContainZoneNumber(device);
    }

    /// <summary>
    /// A null device keeps the default group. Devices supporting wireless sirens without zones move
    /// this output into group 3 with the generic output title, changing this instance's own Group
    /// object.
    /// </summary>
    private void CheckIfDoesntContainZoneNumber(IDevice device)
    {
      if (device is null)
        return;

      if (device.Properties.Support.WirelessSirenWithoutZones)
      {
        Group.GroupId = 3;
        Group.GroupTitle = GroupType.Output.EnumDescriptionToString();
      }
    }

    #region Methods

    public void AddOrUpdateSection(SectionValue section)
    {
      // Same rule as for inputs: one section per Type, updated in place or appended.
      var exists = SnapLSections.Any(s => s.Type == section.Type);
      if (exists)
      {
        SnapLSections.First(s => s.Type == section.Type).CopyFrom(section);
      }
      else
      {
        SnapLSections.Add(section);
      }
    }

    public string EmergencyIconResource(DeviceSupportedProperties support, string emergency)
    {
      // NewWirelessKeypad takes precedence over KP32, and the plain keypad prefix is used when
      // neither flag is set.
      var iconType = support.NewWirelessKeypad ? nameof(MenuIcons.KPNew) : (support.KP32 ? nameof(MenuIcons.KP32) : nameof(MenuIcons.KP));
      if (this is ICpxWirelessOutput)
      {
        // Only wireless outputs map "Panic" to "PanicLoud"; wired ones keep the name as given. For
        // example, a wired output on a KP32-only device with "Fire" gives "KP32FireButton".
        if (emergency == "Panic") emergency = "PanicLoud";
      }
      return iconType + emergency + "Button";
    }

    public virtual object Clone() => OutputFactory.GetCpxWiredOutput(this);
    #endregion
  }
}
