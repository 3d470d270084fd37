/*
 * Polls an information serial port, feeds every read into a shared monitor state, and drains the
 * events that state decodes. No event is forwarded until a description event arrives. That event
 * selects the device type, loads its event list into the log service and installs a new device
 * into the state. Each later event goes to the caller's callback and is turned into log events.
 * Those log events are kept in a bounded, lock-guarded list, because StartListening blocks its own
 * thread while queries and ForceConsumeEvents run on others.
 */
namespace GaltaLio.Services
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;

    using NLog;

    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Monitor;
    using GaltaLio.Domain.Monitor.MonitorEvents;
    using GaltaLio.Interfaces;
    using GaltaLio.Services.LogService;
    using GaltaLio.Services.MonitorState;
    using GaltaLio.Utils;

    public class MonitorService : IMonitorService
    {
        #region Fields

        private readonly IInformationSerialPortAdapter _serialPort;
        private readonly IMonitorState _monitorState;
        private readonly ILogService _logService;
        private readonly IDeviceService _deviceService;
        private readonly Logger _logger;

        /// <summary>
        /// Gate for forwarding events: false until the first description event of a session has
        /// been handled.
        /// </summary>
        private bool _descEventReceived = false;
        private DeviceType _currentDeviceType;
        /// <summary>
        /// Oldest-first buffer of kept log events, capped at Constants.LogEventsLimit. It also
        /// serves as the lock object for every access.
        /// </summary>
        private readonly List<LogEvent> _loggedEvents;
        
        /// <summary>
        /// The polling loop runs while this is true; StopListening or one-shot mode clears it.
        /// </summary>
        private bool _isAnybodyListening = false;
        #endregion
        
        #region Properties
        
        public string DecryptionCode
        {
            get => _monitorState.DecryptionCode;
            set => _monitorState.DecryptionCode = value;
        }
        
        #endregion
        
        #region Construct
        
        public MonitorService(IInformationSerialPortAdapter serialPort, IMonitorState monitorState, IFileService fileService, ILogService logService, IDeviceService deviceService)
        {
            _serialPort = serialPort;
            _monitorState = monitorState;
            
            _logService = logService;
            _deviceService = deviceService;

            _logger = LogManager.GetCurrentClassLogger();

            _loggedEvents = new List<LogEvent>();
        }
        
        #endregion
        
        #region Public Methods

        /// <summary>
        /// Blocks the calling thread until the flag is cleared. The gate is reset and the log
        /// service reset before the first read, so a restarted session waits for a fresh
        /// description event. Each pass sleeps 50 ms, reads the port, feeds the state and drains
        /// it.
        /// </summary>
        public void StartListening(Action<MonitorEventBase> onEventAction, Action<LogEvent> onLogAction, Action onGetData, bool onlyOnePortRead = false)
        {
            _isAnybodyListening = true;
            _descEventReceived = false;
            _serialPort.OpenPort();
            _logService.Reset();
            while (_isAnybodyListening)
            {
                Thread.Sleep(50);
                var res = _serialPort.Read();

                if (res != null && res.Length > 0)
                {
                    // onGetData fires only when bytes arrived. Feed below is still called on every
                    // pass, even when the read returned null or nothing.
                    onGetData();
                }
                _monitorState.Feed(res, true);

                ConsumeEvents(onEventAction, onLogAction);
                
                // One-shot mode runs exactly one read-and-drain pass and leaves the port open.
                if (onlyOnePortRead)
                {
                    _isAnybodyListening = false;
                }
            }
        }

        public void StopListening()
        {
            // The loop sees the cleared flag only at its next check, after finishing the pass in
            // progress.
            _isAnybodyListening = false;
            _serialPort.Close();
        }

        /// <summary>
        /// Drains the state until Consume returns null. Events consumed before the description
        /// event are dropped. The description event itself is forwarded, because InitDeviceInfo
        /// opens the gate before the check below.
        /// </summary>
        private void ConsumeEvents(Action<MonitorEventBase> onEventAction, Action<LogEvent> onLogAction)
        {
            MonitorEventBase monitorEvent;
            do
            {
                monitorEvent = _monitorState.Consume();
                
                if (!_descEventReceived && monitorEvent is DescMonitorEvent description)
                {
                    InitDeviceInfo(description);
                }
                
                // The sleep runs once per consumed item, including the final null. Draining 10
                // events therefore takes at least 11 × 50 = 550 ms.
                Thread.Sleep(50);
                if (monitorEvent != null && _descEventReceived)
                {
                    onEventAction?.Invoke(monitorEvent);
                    var logEvents = MonitorEventToLogEvent(monitorEvent);
                    if (logEvents != null)
                    {
                        foreach (var logEvent in logEvents)
                        {
                            // Log events that are neither shown nor saved are discarded here.
                            if (logEvent.ShowOnLog || logEvent.SaveToFile)
                            {
                                lock (_loggedEvents)
                                {
                                    // Removing the head before adding keeps the count at the
                                    // limit. With a limit of 3 and [a,b,c], adding d gives
                                    // [b,c,d]. The callback below runs outside the lock.
                                    if (_loggedEvents.Count >= Constants.LogEventsLimit)
                                    {
                                        _loggedEvents.RemoveAt(0);
                                    }

                                    _loggedEvents.Add(logEvent);
                                }
                                if (logEvent.ShowOnLog)
                                {
                                    onLogAction?.Invoke(logEvent);
                                }
                            }
                        }
                    }
                }
            } while (monitorEvent != null);
        }

        /// <summary>
        /// A failure in the log service is logged and yields no log events, so draining continues
        /// with the next event.
        /// </summary>
        private IEnumerable<LogEvent> MonitorEventToLogEvent(MonitorEventBase monitorEvent)
        {
            try
            {
                return _logService.GetEventName(monitorEvent, EventsDirection.Normal);
            }
            catch(Exception e)
            {
                _logger.Error($"Error during parse event {e}");
                return Enumerable.Empty<LogEvent>();
            }
        }

        private void InitDeviceInfo(DescMonitorEvent description)
        {
            // The gate opens before any work, so a failed event-list load is only logged. The
            // device is still created and handed to the state.
            _descEventReceived = true;
            _currentDeviceType = _deviceService.GetDeviceTypeUsingBasicInfo(description.ProductId, description.ProductVersion, description.SoftModules);

            try
            {
                _logService.LoadEventsListForDevice(_currentDeviceType);
            }
            catch (Exception e)
            {
                _logger.Error("Cannot load events: " + e.Message);
            }
            
            var device = _deviceService.CreateNewDevice(_currentDeviceType);
            _monitorState.UpdateDeviceInfo(device);
        }

        /// <summary>
        /// Each read copies the shown events under the lock. Filtering and paging then work on that
        /// snapshot outside it.
        /// </summary>
        private IEnumerable<LogEvent> _loggedEventsOnLog { get { lock (_loggedEvents) { return _loggedEvents.Where(e => e.ShowOnLog).ToList(); } } }

        public int GetLogEventsCount()
        {
            return _loggedEventsOnLog.Count();
        }

        /// <summary>
        /// Unlike the other queries, this includes events kept only for saving to file.
        /// </summary>
        public IEnumerable<LogEvent> GetAllMonitorEvents()
        {
            lock (_loggedEvents) { return _loggedEvents.ToList(); }
        }

        /// <summary>
        /// index and count apply to shown events only. index 20 with count 10 returns the 21st to
        /// 30th shown event.
        /// </summary>
        public IEnumerable<LogEvent> GetLogEvents(int index, int count)
        {
            return _loggedEventsOnLog.Skip(index).Take(count);
        }

        public IEnumerable<LogEvent> GetLogEvents(Func<LogEvent, bool> filterFunction)
        {
            return _loggedEventsOnLog.Where(filterFunction);
        }

        public IEnumerable<LogEvent> GetLogEvents(Func<LogEvent, bool> filterFunction, int index, int count)
        {
            return _loggedEventsOnLog.Where(filterFunction).Skip(index).Take(count);
        }

        public void ClearLogEvents()
        {
            lock (_loggedEvents) { _loggedEvents.Clear(); }
        }

        /// <summary>
        /// Builds filter entries for a fixed list of 14 event classes. An entry is kept only if
        /// that class's sample log event is shown on the log. Every entry starts unselected and
        /// shares the same change callback.
        /// </summary>
        public ICollection<MonitorFilteringEventType> GetMonitorFilteringEventTypes(Action filteringChanged)
        {
            var monitorFilteringEventTypes = new List<MonitorFilteringEventType>();
            var monitorEventClasses = new List<MonitorEventClass>
            {
                MonitorEventClass.Feedback,
                MonitorEventClass.EnrollAck,
                MonitorEventClass.Unenroll,
                MonitorEventClass.InputStatus,
                MonitorEventClass.ZoneBypass,
                MonitorEventClass.InputBypass,
                MonitorEventClass.OutputStatus,
                MonitorEventClass.SequenceActivity,
                MonitorEventClass.ElectricalShock,
                MonitorEventClass.PartitionArmedState,
                MonitorEventClass.PartitionTriggered,
                MonitorEventClass.PartitionPreAlarm,
                MonitorEventClass.DeviceState,
                MonitorEventClass.LowVoltage
            };
            
            foreach (var monitorEventClass in monitorEventClasses)
            {
                var monitorEvent = LogEvent.GetMonitorEventFromClass(monitorEventClass);
                if (monitorEvent.ShowOnLog)
                {
                    monitorFilteringEventTypes.Add(new MonitorFilteringEventType
                    {
                        EventClass = monitorEventClass,
                        ImageResourceName = monitorEvent.ImageResourceName,
                        IsSelected = false,
                        FilteringChanged = filteringChanged,
                        ImageColor = monitorEvent.ImageColor,
                    });
                }
            }

            return monitorFilteringEventTypes;
        }

        /// <summary>
        /// Bytes fed here are only decoded into queued events. They reach callbacks on the next
        /// drain by the listening loop or ForceConsumeEvents.
        /// </summary>
        public void FeedRawData(byte[] rawData)
        {
            _monitorState.Feed(rawData, true);
        }

        /// <summary>
        /// Runs on the thread pool. With initDevice it consumes up to the first description event,
        /// initialises the device from it, clears the state and returns without invoking any
        /// callback. Without it, it drains like ConsumeEvents but without the per-event sleep and
        /// without handling description events, so events are dropped until the gate is open.
        /// </summary>
        public Task ForceConsumeEvents(Action<MonitorEventBase> onEventAction, Action<LogEvent> onLogAction, bool initDevice)
        {
            return Task.Run(() =>
            {
                MonitorEventBase monitorEvent;
                if (initDevice)
                {
                    do
                    {
                        monitorEvent = _monitorState.Consume();

                        if (monitorEvent is DescMonitorEvent description)
                        {
                            InitDeviceInfo(description);
                            // After initialisation the state is cleared and the loop stops at this
                            // event, so nothing queued after it is consumed here.
                            _monitorState.Clear();
                            break;
                        }
                    } while (monitorEvent != null);
                    return;
                }

                do
                {
                    monitorEvent = _monitorState.Consume();
                    if (monitorEvent != null && _descEventReceived)
                    {
                        onEventAction?.Invoke(monitorEvent);
                        var logEvents = MonitorEventToLogEvent(monitorEvent);
                        if (logEvents != null)
                        {
                            foreach (var logEvent in logEvents)
                            {
                                if (logEvent.ShowOnLog || logEvent.SaveToFile)
                                {
                                    lock (_loggedEvents)
                                    {
                                        if (_loggedEvents.Count >= Constants.LogEventsLimit)
                                        {
                                            _loggedEvents.RemoveAt(0);
                                        }

                                        _loggedEvents.Add(logEvent);
                                    }
                                    if (logEvent.ShowOnLog)
                                    {
                                        onLogAction?.Invoke(logEvent);
                                    }
                                }
                            }
                        }
                    }
                } while (monitorEvent != null);
            });
        }
        #endregion
    }
}
