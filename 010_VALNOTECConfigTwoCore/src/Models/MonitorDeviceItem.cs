/*
 * Wraps one monitored zone for display, turning a zone status package and separately reported arm,
 * tamper and lock flags into bindable state, colors, icon and text. Assigning Package is the main
 * entry point: it rebuilds the description and icon, parses extra sections, rebuilds the
 * additional-state lines and extra-state letters, and copies the zone numbers.
 * GetStateFromPackages then picks State, and each change to State or AdditionalStates recomputes
 * FullState, where a tamper from either source overrides the rest. Colors come from IColorService
 * by keys built from enum names, and wireless devices are looked up by serial number through
 * IWirelessDeviceService.
 */
using BrabeTia.MvvmApp.Services;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Snap.Rfids;
using GaltaLio.Domain.WirelessDevices.Sirens;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross.ViewModels;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using VALNOTEC.Config.Two.Core.Utils;

namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Wrapper model for monitoring devices
    /// </summary>
    public class MonitorDeviceItem : MvxViewModel, IListItem
    {
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IColorService _colorService;
        private readonly IParserService _parserService;
        /// <summary>
        /// Extra states in insertion order without duplicates; ExtraStateText turns them into one
        /// letter each.
        /// </summary>
        private readonly List<MonitorDeviceExtraState> _deviceExtraStates;
        
        private ZoneStatusMultiStatusPackage _package;
        private MonitorDeviceState _fullState;
        private System.Drawing.Color _fullStateBackground;
        private MonitorDeviceState _state;
        private System.Drawing.Color _stateForeground;
        private ObservableCollection<MonitorDeviceColoredText> _additionalStates;
        private string _deviceInfo;
        private byte _id;
        private string _displayedNumber;

        /// <summary>
        /// These starting values are replaced in the constructor by InitializePackage.
        /// </summary>
        private string _iconResourceName = "NoneImage";
        private double _iconHeight = 36;
        /// <summary>
        /// Set only when a wireless package is assigned, and null if its serial number is unknown;
        /// the siren and keypad checks also require IsWireless.
        /// </summary>
        private WirelessDevice _wirelessDevice;
        /// <summary>
        /// Set when the package reports a tamper that State does not already show; it feeds
        /// UpdateFullState and is reset at the start of each GetAdditionalStates run and when
        /// GetStateFromPackages receives a tamper.
        /// </summary>
        private bool _isExtraTampered;

        /// <summary>
        /// Status message
        /// </summary>
        public ZoneStatusMultiStatusPackage Package
        {
            get => _package;
            set
            {
                // The order matters: GetZoneModeInfo sets _wirelessDevice and the icon, and
                // GetAdditionalStates reads IsWireless from the new package and sets
                // _isExtraTampered before the AdditionalStates setter recomputes FullState. The
                // value must not be null, because each step reads its fields.
                SetProperty(ref _package, value);
                DeviceInfo = GetZoneModeInfo();
                ExtraSections = GetExtraInfo(_package.ExtraData);
                AdditionalStates = GetAdditionalStates();
                Id = _package.ZoneNumber;
                DisplayedNumber = _package.ZoneDisplayNumber;

                // Refreshes computed properties such as PartitionInfo, IsWireless,
                // SignalStrengthText and OutputNumber, which have no setters of their own.
                RaiseAllPropertiesChanged();
            }
        }

        /// <summary>
        /// Indicates is the Package not null
        /// </summary>
        public bool HasAdditionalInfo => Package != null;

        /// <summary>
        /// Full state of detector, represents the state with combined both ExtraState and State properties. Has always highest priority
        /// </summary>
        public MonitorDeviceState FullState
        {
            get => _fullState;
            set
            {
                SetProperty(ref _fullState, value);
                // The key is built from the enum name; for example, Tamper gives
                // MonitorDeviceBackgroundTamper.
                FullStateBackground = _colorService.GetColor($"MonitorDeviceBackground{value}");
            }
        }

        /// <summary>
        /// Background color of FullState property
        /// </summary>
        public System.Drawing.Color FullStateBackground
        {
            get => _fullStateBackground;
            set => SetProperty(ref _fullStateBackground, value);
        }

        /// <summary>
        /// Device state
        /// </summary>
        public MonitorDeviceState State
        {
            get => _state;
            set
            {
                SetProperty(ref _state, value);
                // The foreground is looked up before FullState is recomputed; for example, Arm
                // gives the key MonitorForegroundArm.
                StateForeground = _colorService.GetColor($"MonitorForeground{value}");
                UpdateFullState();
            }
        }

        /// <summary>
        /// Text color of State property.
        /// </summary>
        public System.Drawing.Color StateForeground
        {
            get => _stateForeground;
            set => SetProperty(ref _stateForeground, value);
        }

        /// <summary>
        /// Collection of additional states like: Low battery, Tampered...
        /// </summary>
        public ObservableCollection<MonitorDeviceColoredText> AdditionalStates
        {
            get => _additionalStates;
            set
            {
                SetProperty(ref _additionalStates, value);
                // Recomputed here because GetAdditionalStates may have changed _isExtraTampered
                // just before this setter runs.
                UpdateFullState();
            }
        }

        /// <summary>
        /// Basic desctription of the device
        /// </summary>
        public string DeviceInfo
        {
            get => _deviceInfo;
            set => SetProperty(ref _deviceInfo, value);
        }

        public byte Id
        {
            get => _id;
            set => SetProperty(ref _id, value);
        }

        public string DisplayedNumber
        {
            get => _displayedNumber;
            set => SetProperty(ref _displayedNumber, value);
        }

        /// <summary>
        /// One letter per extra state, the first character of its enum name, in insertion order;
        /// for example, BatteryLow then Service gives BS. Empty when no extra state is set.
        /// </summary>
        public string ExtraStateText => string.Join(string.Empty, _deviceExtraStates.Select(s => s.ToString()[0]));

        public string IconResourceName
        {
            get => _iconResourceName;
            set => SetProperty(ref _iconResourceName, value);
        }

        public double IconHeight
        {
            get => _iconHeight;
            set => SetProperty(ref _iconHeight, value);
        }

        public ICollection<SectionValue> ExtraSections { get; private set; }

        /// <summary>
        /// Empty when no package has been assigned; otherwise built from the package's partition
        /// flags with the tooltip text color key.
        /// </summary>
        public IList<ListItemPartitionModel> PartitionInfo => 
            HasAdditionalInfo 
                ? PartitionHelper.CreatePartitionInfo(Package.ZonePartitions, "MonitorDeviceTooltipDataText") 
                : new List<ListItemPartitionModel>();
        public string PartitionInfoUnicode => HasAdditionalInfo ? PartitionHelper.CreatePartitionInfoAsUnicodeString(Package.ZonePartitions) : string.Empty;
        
        public bool IsWireless => HasAdditionalInfo && Package.ZoneMode == ZoneStatusZoneMode.Wireless;
        public string SignalStrengthText => HasAdditionalInfo ? Functions.ValueToPercentString(Package.SignalStrength, true) : string.Empty;
        public string DeviceType => IsWireless ? Resource.Wireless : Resource.Wired;
        public bool IsWirelessSiren => IsWireless && _wirelessDevice is Siren;
        public bool IsWirelessKeypad => IsWireless && _wirelessDevice is GaltaLio.Domain.WirelessDevices.Keypads.Keypad;
        /// <summary>
        /// The response type is hidden for wireless sirens and keypads and shown for every other
        /// zone, wired or wireless.
        /// </summary>
        public bool DisplayResponseType => !IsWirelessSiren && !IsWirelessKeypad;

        /// <summary>
        /// Read from the parsed extra sections of type LineOut; a positive value counts as an
        /// assigned output in GetStateFromPackages.
        /// </summary>
        public int OutputNumber => SectionValue.GetValueIfAny<int>(ExtraSections, SectionType.LineOut);
        public bool DisplayOutputNumber => OutputNumber > 0;

        public MonitorDeviceItem(IWirelessDeviceService wirelessDeviceService, IColorService colorService, IParserService parserService)
        {
            _wirelessDeviceService = wirelessDeviceService;
            _colorService = colorService;
            _parserService = parserService;

            // ExtraSections exists before any package, so OutputNumber can be read early.
            ExtraSections = new List<SectionValue>();
            _deviceExtraStates = new List<MonitorDeviceExtraState>(2);
            // Assigning through the setter runs UpdateFullState with the default State, which
            // looks up a background color; the direct field writes below then set both colors back
            // to default without raising change notifications.
            AdditionalStates = new ObservableCollection<MonitorDeviceColoredText>();
            InitializePackage();
            _fullStateBackground = default(System.Drawing.Color);
            _stateForeground = default(System.Drawing.Color);
        }

        private void InitializePackage()
        {
            // Same icon and height that GetZoneModeInfo uses for wired modes.
            IconResourceName = "In";
            IconHeight = 14;
        }

        /// <summary>
        /// A tamper from either State or the package's extra flag wins; for example, State Arm with
        /// _isExtraTampered true gives FullState Tamper. Otherwise FullState equals State.
        /// </summary>
        private void UpdateFullState() => FullState = State == MonitorDeviceState.Tamper || _isExtraTampered ? MonitorDeviceState.Tamper : State;

        private string GetZoneModeInfo()
        {
            // Wired modes get the wired icon and a text formatted with the mode name; wireless
            // looks up the device; NoMode and unlisted modes return empty text and leave the icon
            // as it was.
            switch (Package.ZoneMode)
            {
                case ZoneStatusZoneMode.Disarmed:
                case ZoneStatusZoneMode.InstantArmFullPrt:
                case ZoneStatusZoneMode.InstantArm:
                case ZoneStatusZoneMode.StayArm:
                case ZoneStatusZoneMode.Fire:
                case ZoneStatusZoneMode.AlwaysOn24H:
                case ZoneStatusZoneMode.Silent24H:
                case ZoneStatusZoneMode.Audible24H:
                    IconHeight = 14;
                    IconResourceName = "In";
                    return string.Format(Resource.ZoneModeWiredTemplate, Package.ZoneMode);
                case ZoneStatusZoneMode.Wireless:
                    _wirelessDevice = _wirelessDeviceService.GetDeviceInstance(Package.SerialNumber);
                    // For an unknown serial number the text says unknown and the icon keeps its
                    // previous value.
                    if (_wirelessDevice == null) return Resource.DeviceUnknown;
                    IconResourceName = _wirelessDevice.IconResourceName;
                    IconHeight = 36;
                    return $"{_wirelessDevice}";
                case ZoneStatusZoneMode.NoMode:
                default:
                    return string.Empty;
            }
        }

        private ObservableCollection<MonitorDeviceColoredText> GetAdditionalStates()
        {
            // Reset first so a tamper from an earlier package does not carry over.
            _isExtraTampered = false;

            var zoneByte = Package.Status;
            var additionalStates = new ObservableCollection<MonitorDeviceColoredText>();

            // For a wired zone the method returns here, before the battery, malfunction and
            // service extra states are updated.
            if (!IsWireless) return additionalStates;

            // LowBatteryWarning is numeric; any nonzero value counts as a warning.
            if (zoneByte.LowBatteryWarning != 0)
            {
                additionalStates.Add(new MonitorDeviceColoredText
                {
                    Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Orange}"),
                    Text = Resource.LowBatteryWarning
                });

                SetAdditionalState(MonitorDeviceExtraState.BatteryLow, true);
            }
            else
            {
                SetAdditionalState(MonitorDeviceExtraState.BatteryLow, false);
            }

            // Skipped when State already shows Tamper, so the tamper is not listed twice; unlike
            // the other lines it adds no extra-state letter and only sets the flag for FullState.
            if (zoneByte.Tamper && State != MonitorDeviceState.Tamper)
            {
                additionalStates.Add(new MonitorDeviceColoredText
                {
                    Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Red}"),
                    Text = Resource.Tamper
                });
                _isExtraTampered = true;
            }

            if (zoneByte.Malfunction)
            {
                additionalStates.Add(new MonitorDeviceColoredText
                {
                    Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Orange}"),
                    Text = Resource.Malfunction
                });

                SetAdditionalState(MonitorDeviceExtraState.Malfunction, true);
            }
            else
            {
                SetAdditionalState(MonitorDeviceExtraState.Malfunction, false);
            }

            if (zoneByte.ServiceTime)
            {
                additionalStates.Add(new MonitorDeviceColoredText
                {
                    Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Orange}"),
                    Text = Resource.ServiceTime
                });

                SetAdditionalState(MonitorDeviceExtraState.Service, true);
            }
            else
            {
                SetAdditionalState(MonitorDeviceExtraState.Service, false);
            }

            return additionalStates;
        }

        /// <summary>
        /// Adds a state at most once and raises ExtraStateText only when it was actually added;
        /// removing always raises, even if the state was absent.
        /// </summary>
        public void SetAdditionalState(MonitorDeviceExtraState state, bool isSet)
        {
            if (isSet)
            {
                if (!_deviceExtraStates.Contains(state))
                {
                    _deviceExtraStates.Add(state);
                    RaisePropertyChanged(() => ExtraStateText);
                }
            }
            else
            {
                _deviceExtraStates.Remove(state);
                RaisePropertyChanged(() => ExtraStateText);
            }
        }

        /// <summary>
        /// Picks State by priority: locked, then tampered, then armed, then an idle state. Setting
        /// State also recomputes FullState.
        /// </summary>
        public void GetStateFromPackages(bool armed, bool tampered, bool locked)
        {
            if (locked)
            {
                State = MonitorDeviceState.Lock;
            }
            else if (tampered)
            {
                // The flag is cleared before State is set so that FullState comes from State
                // alone, and the duplicate tamper line, matched by its text, is removed from the
                // list.
                _isExtraTampered = false;
                State = MonitorDeviceState.Tamper;
                var coloredText = AdditionalStates.FirstOrDefault(s =>s.Text == Resource.Tamper);
                if (coloredText != null) AdditionalStates.Remove(coloredText);
            }
            else if (armed)
            {
                State = MonitorDeviceState.Arm;
            }
            else
            {
                if (HasAdditionalInfo)
                {
                    // A zone with no partition flag set that is not a 24-hour type counts as
                    // unused; otherwise it shows an assigned output when OutputNumber is positive,
                    // or no information.
                    var hasAssignedPartition = Package.ZonePartitions.Any(p => p);
                    var is24Detector = Is24Detector(Package.ZoneType);
                    if (!hasAssignedPartition && !is24Detector)
                    {
                        State = MonitorDeviceState.Unused;
                    }
                    else
                    {
                        State = DisplayOutputNumber ? MonitorDeviceState.AssignedOutput : MonitorDeviceState.NoInformation;
                    }
                }
                else
                {
                    // Without a package the partition check is skipped, and only the output number
                    // decides.
                    State = DisplayOutputNumber ? MonitorDeviceState.AssignedOutput : MonitorDeviceState.NoInformation;
                }
            }
        }

        /// <summary>
        /// Parses the extra data into sections. Any exception is swallowed and the sections added
        /// before it are still returned, so bad input yields a partial or empty list.
        /// </summary>
        private ICollection<SectionValue> GetExtraInfo(string extraData)
        {
            var sections = new List<SectionValue>();
            try
            {
                var sectionStrings = _parserService.GetSections(extraData);
                foreach (var sectionString in sectionStrings)
                {
                    sections.Add(new SectionValue(sectionString));
                }
            }
            catch
            {
                // ignored
            }
            return sections;
        }

        /// <summary>
        /// True only for the six 24-hour normally open or normally closed response types listed,
        /// including those that do not count in statistics.
        /// </summary>
        private bool Is24Detector(InputResponseType responseType)
        {
            switch (responseType)
            {
                case InputResponseType.NormallyOpen24H:
                case InputResponseType.NormallyClose24H:
                case InputResponseType.NormallyOpenSeal24H:
                case InputResponseType.NormallyCloseSeal24H:
                case InputResponseType.NormallyOpen24HDoesNotCountInStatistics:
                case InputResponseType.NormallyClose24HDoesNotCountInStatistics:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// The localized zone word, a space, then DisplayedNumber.
        /// </summary>
        public override string ToString() => Resource.Zone + " " + DisplayedNumber;
    }
}
