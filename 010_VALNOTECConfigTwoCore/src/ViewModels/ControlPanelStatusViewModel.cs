/*
 * Keeps a live status panel for a connected monitoring device, fed by ReceivedMonitorEventMessage
 * on the main thread. Update reads each event: description events set the serial number, hardware
 * and firmware versions, device type and supported properties, while multi-status events update
 * server status, AC and battery voltage, signal label, enabled channel states and the PSTN
 * indicator. A one-second timer is started by StartListeningMessage and stopped by
 * StoppedListeningMessage. It advances the displayed device clock locally and counts seconds since
 * the last event. Update never sets the clock itself; it queues a correction in _nextDateTime,
 * which the timer applies on its next tick. Changes to Type or SerialNumber publish a
 * ReceivedDeviceBasicInfoMessage.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Timers;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Devices;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages.ChannelState;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using SelriRix.Core.Models.Monitor;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using BrabeTia.MvvmApp.Converters;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Services;
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ControlPanelStatusViewModel : BaseViewModel
    {
        private GaltaLio.Domain.Device.DeviceType _type;

        public GaltaLio.Domain.Device.DeviceType Type
        {
            get { return _type; }
            set
            {
                // On a real type change, a blank device of the new type supplies the
                // supported-properties set. It is written to the field directly, so no Support
                // change notification is raised here.
                if (value != _type)
                {
                    IDevice device = DeviceFactory.GetBlankDevice(value, false);
                    _support = device.Properties.Support;
                }

                SetProperty(ref _type, value);
                // These notifications and the basic-info message run on every set, even when the
                // value is unchanged, so each description event republishes the basic info.
                RaisePropertyChanged(() => IsDeviceDetected);
                NotifyAboutDeviceBasicInfo();
            }
        }

        private uint _serialNumber;

        public uint SerialNumber
        {
            get { return _serialNumber; }
            set
            {
                SetProperty(ref _serialNumber, value);
                NotifyAboutDeviceBasicInfo();
            }
        }

        private string _firmware;

        public string Firmware
        {
            get { return _firmware; }
            set { SetProperty(ref _firmware, value); }
        }

        private string _hardware;

        public string Hardware
        {
            get { return _hardware; }
            set { SetProperty(ref _hardware, value); }
        }


        private MonitorThreeStateValue _ac;

        public MonitorThreeStateValue AC
        {
            get { return _ac; }
            set { SetProperty(ref _ac, value); }
        }


        private MonitorThreeStateValue _battery;

        public MonitorThreeStateValue Battery
        {
            get { return _battery; }
            set
            {
                SetProperty(ref _battery, value);
                // Battery and DC share the backing field _battery. Setting either one raises a
                // change for the other, so bindings to both names stay in step.
                RaisePropertyChanged(() => DC);
            }
        }

        public MonitorThreeStateValue DC
        {
            get { return _battery; }
            set
            {
                SetProperty(ref _battery, value);
                RaisePropertyChanged(() => Battery);
            }
        }


        private MonitorThreeStateValue _signal;

        public MonitorThreeStateValue Signal
        {
            get { return _signal; }
            set { SetProperty(ref _signal, value); }
        }


        private MonitorDeviceColoredText _pstn;

        public MonitorDeviceColoredText PSTN
        {
            get { return _pstn; }
            set { SetProperty(ref _pstn, value); }
        }

        private DateTime _dateAndTime;

        public DateTime DateAndTime
        {
            get { return _dateAndTime; }
            set
            {
                SetProperty(ref _dateAndTime, value);
                RaisePropertyChanged(() => Date);
                RaisePropertyChanged(() => Time);
            }
        }

        public string Date
        {
            get { return DateAndTime.ToString("yyyy-MM-dd"); }
        }

        public string Time
        {
            get { return DateAndTime.ToString("HH:mm:ss"); }
        }

        private ServerStatusType _serverStatus;

        public ServerStatusType ServerStatus
        {
            get { return _serverStatus; }
            set { SetProperty(ref _serverStatus, value); }
        }

        private int _messageSecondsDifference;

        public int MessageSecondsDifference
        {
            get { return _messageSecondsDifference; }
            set
            {
                SetProperty(ref _messageSecondsDifference, value);
                RaisePropertyChanged(() => MessageSecondsDifferenceText);
            }
        }

        public string MessageSecondsDifferenceText
        {
            // For example, 7 seconds gives the TimeSinceLastTransmission text, then 7, then the
            // UnitSecond text, separated by spaces.
            get { return $"{Resource.TimeSinceLastTransmission} {MessageSecondsDifference} {Resource.UnitSecond}"; }
        }

        private bool _messageDifferenceVisibility;

        public bool MessageDifferenceVisibility
        {
            get { return _messageDifferenceVisibility; }
            set { SetProperty(ref _messageDifferenceVisibility, value); }
        }

        /// <summary>
        /// None means no device has been recognised yet; the Type setter raises this property
        /// whenever Type is assigned.
        /// </summary>
        public bool IsDeviceDetected => Type != GaltaLio.Domain.Device.DeviceType.None;

        private DeviceSupportedProperties _support;

        public DeviceSupportedProperties Support
        {
            get { return _support; }
            set { SetProperty(ref _support, value); }
        }

        private ObservableCollection<ChannelStateModel> _channelsState;

        public ObservableCollection<ChannelStateModel> ChannelsState
        {
            get { return _channelsState; }
            private set { SetProperty(ref _channelsState, value); }
        }

        private bool _showChannelStates;

        public bool ShowChannelStates
        {
            get { return _showChannelStates; }
            set { SetProperty(ref _showChannelStates, value); }
        }


        /// <summary>
        /// Tick period of the timer, and also the step added to the displayed clock on each tick
        /// without a pending correction.
        /// </summary>
        private readonly int IntervalInMiliseconds = 1000;
        /// <summary>
        /// DateTime.MinValue is the marker for no pending clock correction.
        /// </summary>
        private DateTime _nextDateTime = DateTime.MinValue;
        private readonly IDeviceService _deviceService;
        private readonly IFirmwareService _firmwareService;
        /// <summary>
        /// Reset on StartListening and on each received event; UpdateTime measures elapsed time
        /// from it.
        /// </summary>
        private DateTime _lastMessageTime;
        private Timer _timer;
        private readonly IColorService _colorService;

        /// <summary>
        /// Minimum drift in milliseconds between the event time and the displayed clock before a
        /// correction is queued.
        /// </summary>
        private const int MilisecsDiffToUpdate = 1500;

        public ControlPanelStatusViewModel(IDeviceService deviceService, IFirmwareService firmwareService,  IColorService colorService)
        {
            _deviceService = deviceService;
            _firmwareService = firmwareService;
            _colorService = colorService;

            // Stays null until a description event arrives or Type changes. While it is null,
            // events other than description and multi-status never queue a clock correction.
            _support = null;

            ServerStatus = ServerStatusType.Disconnected;
            ChannelsState = new ObservableCollection<ChannelStateModel>();

            InitializeControls();
            // Update touches bound properties and the ChannelsState collection, so it is delivered
            // on the main thread. The start and stop handlers use a plain subscription.
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ReceivedMonitorEventMessage>(Update));
            _subscriptionTokens.Add(_messenger.Subscribe<StartListeningMessage>(StartListening));
            _subscriptionTokens.Add(_messenger.Subscribe<StoppedListeningMessage>(StopListening));
        }

        private void InitializeControls()
        {
            // System.Timers.Timer raises Elapsed on a thread-pool thread, so UpdateTime sets bound
            // properties off the UI thread.
            _timer = new Timer(IntervalInMiliseconds);
            _timer.Elapsed += UpdateTime;

            // Each value object gets three threshold settings. How they are applied is up to the
            // MonitorThreeStateValue types. Battery and AC also get a unit suffix.
            Signal = Mvx.IoCProvider.IoCConstruct<MonitorThreeStateValueSignal>();
            Signal.LowValue = 30;
            Signal.MediumValue = 60;
            Signal.HighValue = 100;

            Battery = Mvx.IoCProvider.IoCConstruct<MonitorThreeStateValue>();
            Battery.LowValue = 10;
            Battery.MediumValue = 11;
            Battery.HighValue = 15;
            Battery.ValueInfo = "V";

            AC = Mvx.IoCProvider.IoCConstruct<MonitorThreeStateValue>();
            AC.LowValue = 14;
            AC.MediumValue = 16;
            AC.HighValue = 22;
            AC.ValueInfo = "V";

            PSTN = Mvx.IoCProvider.IoCConstruct<MonitorDeviceColoredText>();
            PSTN.Text = Resource.UnknownState;

        }

        /// <summary>
        /// Advances the clock once per tick. A pending correction replaces the clock as-is and is
        /// cleared; otherwise 1000 ms is added. Then the age of the last message is rounded to
        /// whole seconds. For example, 4.6 s gives 5, and 4.5 gives 4 under Math.Round's default
        /// to-even rounding. The counter becomes visible at 4 or more.
        /// </summary>
        private void UpdateTime(object source, ElapsedEventArgs e)
        {
            if (_nextDateTime != DateTime.MinValue)
            {
                DateAndTime = _nextDateTime;
                _nextDateTime = DateTime.MinValue;
            }
            else
            {
                DateAndTime = DateAndTime.AddMilliseconds(IntervalInMiliseconds);
            }

            double secondsDifference = DateTime.Now.Subtract(_lastMessageTime).TotalSeconds;
            MessageSecondsDifference = (int) Math.Abs(Math.Round(secondsDifference));
            MessageDifferenceVisibility = MessageSecondsDifference >= 4;
        }

        private void Update(ReceivedMonitorEventMessage message)
        {
            MonitorEventBase monitorEvent = message.MonitorEvent;

            _lastMessageTime = DateTime.Now;

            // The raw signal reading is scaled by SignalModifier before being handed to the
            // three-state value.
            Signal.Value = monitorEvent.Signal * MonitorEventBase.SignalModifier;
           
            // For ordinary events the clock is resynchronised only when supported properties are
            // known and do not set NotUsingAllEventsForTimeUpdate. Description and multi-status
            // events force it below.
            bool shouldRefreshDateTime = _support != null && !_support.NotUsingAllEventsForTimeUpdate;

            if (monitorEvent is DescMonitorEvent basicInfo)
            {
                // If any step throws, the error is logged. Properties already assigned before the
                // failure keep their new values, and the later ones keep their old values.
                try
                {
                    SerialNumber = basicInfo.SerialNumber;
                    Hardware = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(basicInfo.HardwareVersion));
                    Firmware = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(basicInfo.FirmwareVersion));
                    // Setting Type already replaces _support from a blank device. When a device is
                    // detected, the full device lookup then overrides it through Support, which
                    // does raise a change notification.
                    Type = _deviceService.GetDeviceTypeUsingBasicInfo(basicInfo.ProductId, basicInfo.ProductVersion,
                        basicInfo.SoftModules, 0);
                    if (IsDeviceDetected)
                    {
                        IDevice device = _deviceService.GetDeviceUsingBasicInfo(basicInfo.ProductId, basicInfo.ProductVersion, basicInfo.SoftModules, 0, false);
                        Support = device.Properties.Support;
                    }
                }
                catch (Exception exception)
                {
                    _logger.Error($"Error reading monitor description: {exception}");
                }

                // A description event always resynchronises the clock, even if the parsing above
                // failed.
                shouldRefreshDateTime = true;
            }

            if (monitorEvent is MultiStatusMonitorEvent multiStatusEvent)
            {
                foreach (MultiStatusPackage package in multiStatusEvent.Packages)
                {
                    if (package is ServerConnectionMultiStatusPackage serverStatusPackage)
                    {
                        ServerStatus = serverStatusPackage.ConnectionStatus;
                    }
                    else if (package is ACVoltageMultiStatusPackage acPackage)
                    {
                        AC.Value = acPackage.Value;
                    }
                    else if (package is BatteryVoltageMultiStatusPackage batteryPackage)
                    {
                        Battery.Value = batteryPackage.Value;
                    }
                    else if (package is MobileTechMultiStatusPackage mobilePackage)
                    {
                        // With a Wi‑Fi-only device, the label is the Wi‑Fi channel description in
                        // brackets. Otherwise it is the description of the reported mobile
                        // technology value. A null Support counts as not Wi‑Fi-only.
                        bool showWifiInfo = Support?.OnlyWifiChannel ?? false;
                        Signal.ValueInfo = showWifiInfo ? $"[{(new EnumDescriptionToStringConverter().Convert(ChannelType.Wifi, typeof(string), null, null) as string)}]" : new EnumDescriptionToStringConverter().Convert(mobilePackage.Value, typeof(string), null, null) as string;
                    }
                    else if (package is ChannelsStateMultiStatusPackage channelsStateComponent)
                    {
                        // The collection is rebuilt from scratch for each package, keeping only
                        // enabled channels. The panel becomes visible and stays so until
                        // StartListening hides it again.
                        ChannelsState.Clear();
                        channelsStateComponent.ChannelsState.Where(c => c.Enabled)
                            .ToList()
                            .ForEach(c => ChannelsState.Add(new ChannelStateModel(c)));
                        
                        RaisePropertyChanged(() => ChannelsState);
                        ShowChannelStates = true;
                    }
                    else if (package is FailuresMultiStatusPackage failuresComponent)
                    {
                        // Tests the bit with value 4 in the Failures flags. For example, Failures
                        // = 6 has it set, so PSTN shows NoConnection in red. Failures = 3 leaves
                        // it clear and shows Connection in green.
                        int telephoneFailuresNumber = 4;
                        if ((failuresComponent.Failures & telephoneFailuresNumber) == 0)
                        {
                            PSTN.Text = Resource.Connection;
                            PSTN.Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Green}");
                        }
                        else
                        {
                            PSTN.Text = Resource.NoConnection;
                            PSTN.Foreground = _colorService.GetColor($"MonitorTextColor{MonitorTextColor.Red}");
                        }
                    }
                }

                shouldRefreshDateTime = true;
            }

            if (shouldRefreshDateTime)
            {
                // The event time is compared with the displayed clock. For example, a display of
                // 12:00:00 against an event at 12:00:02 gives 2000 ms, which is at least 1500, so
                // 12:00:02 is queued. A second correction is not queued while one is still
                // pending, and smaller drift is left to the timer.
                TimeSpan difference = monitorEvent.DateTime.Subtract(DateAndTime);

                if (Math.Abs(difference.TotalMilliseconds) >= MilisecsDiffToUpdate && _nextDateTime == DateTime.MinValue)
                {
                    _nextDateTime = monitorEvent.DateTime;
                }
            }
        }

        /// <summary>
        /// Acts only when the timer is idle, so a repeated start message does not reset anything.
        /// The last-message time is reset so the counter starts near zero, and channel states are
        /// hidden until a channel package arrives.
        /// </summary>
        private void StartListening(StartListeningMessage message)
        {
            if (!_timer.Enabled)
            {
                _lastMessageTime = DateTime.Now;
                _timer.Start();
                ShowChannelStates = false;
            }
        }

        private void StopListening(StoppedListeningMessage message)
        {
            // The displayed clock and last values are kept; only ticking stops and the
            // transmission-age text is hidden.
            _timer.Stop();
            MessageDifferenceVisibility = false;
        }

        private void NotifyAboutDeviceBasicInfo()
        {
            // The serial number is sent as its decimal string together with the current Type.
            _messenger.Publish(new ReceivedDeviceBasicInfoMessage(this, Type, SerialNumber.ToString()));
        }
    }
}
