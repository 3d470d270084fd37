/*
 * Backs an events-history dialog that reads a device's event log sector by sector, keeps every
 * decoded event in LogEvents and shows a filtered, date-grouped copy in FilteredLogEvents and in
 * the chart view model. StartConnectionCommand calls StartReadHistory, which runs TryReadHistory
 * on a worker thread; ReadHistory passes ReadEventsHistory an input model whose callbacks ask for
 * codes and passwords on the main thread and send each received sector to OnHistorySectorReceived.
 * Each accepted sector prepends its events to LogEvents and calls UpdateFilteredCollection
 * incrementally, while the filter property setters trigger a full rebuild through FilterFunction.
 * The raw sector bytes gathered in _fifoMap can be written out by GetLogBytesForEncryption and
 * read back by GetDataFromLogFile. Code and password failures in TryReadHistory retry the read,
 * and other failures end it with a dialog.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Enums;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HistoryService;
using GaltaLio.Services.LogService;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.Base;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using OxyPlot.Axes;
using Constants = VALNOTEC.Config.Two.Core.Utils.Constants;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class EventsHistoryViewModelBase : BaseDialogViewModel, IEventsHistoryViewModel
    {
        /// <summary>
        /// Every decoded event, in the order OnHistorySectorReceived and the file loader produce
        /// it. FilteredLogEvents is always rebuilt or extended from this list.
        /// </summary>
        private List<LogEvent> _logEvents;
        /// <summary>
        /// Header placed after the ';' in the saved log text. GetLogBytesForEncryption adds a
        /// trailer and a closing brace so that the part after ';' forms a complete RTF group.
        /// </summary>
        private readonly string RtfBase = "{\\rtf1\\ansi\\ansicpg1250\\deff0\\deflang1045{\\fonttbl{\\f0\\fnil\\fcharset238 Microsoft Sans Serif;}}";
        /// <summary>
        /// Sequence number of the last accepted sector. -1 means no sector has been accepted yet,
        /// and in that case the next sector is accepted whatever its number.
        /// </summary>
        private int _lastSectorNumber;
        /// <summary>
        /// FIFO version reported by the device. It is written into the saved log so the file loader
        /// can build a HistoryParser for the same version.
        /// </summary>
        private int _fifoVersion;
        /// <summary>
        /// Raw bytes of every accepted sector in the order they arrived. The field is null until
        /// the first read starts, and GetLogBytesForEncryption returns an empty array in that case.
        /// </summary>
        private List<byte> _fifoMap;
        /// <summary>
        /// When true, a full rebuild in UpdateFilteredCollection does not recompute the tri-state
        /// IsAnyFilterTypesSelected or IsExtraFiltering. This keeps a value that was just assigned
        /// from being overwritten.
        /// </summary>
        private bool skipFilterUpdate;
        /// <summary>
        /// Set after a wrong-code or blocked-device failure so that the next GetSnapCode call skips
        /// the stored code and opens the password dialog.
        /// </summary>
        private bool _codeError;
        private bool _deviceTemporarilyBlocked;
        /// <summary>
        /// The OSM password dialog has its own first-try flag, separate from _isFirstTry, which is
        /// shared by the code and OSM-data dialogs.
        /// </summary>
        private bool _isFirstTryOsmPassword;
        private bool _isFirstTry;
        /// <summary>
        /// Group counter shared by the incremental and full paths of UpdateFilteredCollection. It
        /// is only ever incremented, so a rebuild gives new ids instead of reusing old ones.
        /// </summary>
        private long _groupId;

        public List<LogEvent> LogEvents
        {
            get => _logEvents;
            set => SetProperty(ref _logEvents, value);
        }

        private ObservableCollection<LogEvent> _filteredLogEvents;
        public ObservableCollection<LogEvent> FilteredLogEvents
        {
            get => _filteredLogEvents;
            set => SetProperty(ref _filteredLogEvents, value);
        }

        private ObservableCollection<MonitorFilteringEventType> _filteringEventTypes;

        public ObservableCollection<MonitorFilteringEventType> FilteringEventTypes
        {
            get => _filteringEventTypes;
            set => SetProperty(ref _filteringEventTypes, value);
        }

        private bool _isExtraFiltering;

        public bool IsExtraFiltering
        {
            get => _isExtraFiltering;
            set => SetProperty(ref _isExtraFiltering, value);
        }
        
        private bool _isExtraFilteringVisible;

        /// <summary>
        /// The setter also raises change notifications for IsFilterDate and IsFilterTypes, so views
        /// bound to them refresh when the panel opens or closes.
        /// </summary>
        public bool IsExtraFilteringVisible
        {
            get => _isExtraFilteringVisible;
            set
            {
                SetProperty(ref _isExtraFilteringVisible, value);
                RaisePropertyChanged(() => IsFilterDate);
                RaisePropertyChanged(() => IsFilterTypes);
            }
        }

        private string _connectionContent;
        public string ConnectionContent
        {
            get => _connectionContent;
            set => SetProperty(ref _connectionContent, value);
        }

        private string _pauseResumeContent;
        public string PauseResumeContent
        {
            get => _pauseResumeContent;
            set => SetProperty(ref _pauseResumeContent, value);
        }

        private bool _isReadingHistory;
        /// <summary>
        /// The private setter keeps ConnectionContent in step: the start/stop button shows "stop"
        /// while a read is running and "start" otherwise.
        /// </summary>
        public bool IsReadingHistory
        {
            get => _isReadingHistory;
            private set
            {
                SetProperty(ref _isReadingHistory, value);
                ConnectionContent = value ? Resource.HistoryStop : Resource.HistoryStart;
            }
        }

        private int _sectorCount;
        public int SectorCount
        {
            get => _sectorCount;
            set => SetProperty(ref _sectorCount, value);
        }

        private int _sectorCurrent;

        public int SectorCurrent
        {
            get => _sectorCurrent;
            set => SetProperty(ref _sectorCurrent, value);
        }

        private int _progressPercent;

        public int ProgressPercent
        {
            get => _progressPercent;
            set => SetProperty(ref _progressPercent, value);
        }

        private string _filterText;
        public string FilterText
        {
            get => _filterText;
            set
            {
                // Returning early when the value is unchanged avoids a full rebuild of
                // FilteredLogEvents. A whitespace-only text is stored but FilterFunction ignores
                // it.
                if (_filterText == value)
                {
                    return;
                }

                SetProperty(ref _filterText, value);
                UpdateFilteredCollection();
            }
        }
        private DateTime? _filterDateStart;
        public DateTime? FilterDateStart
        {
            get => _filterDateStart;
            set
            {
                SetProperty(ref _filterDateStart, value);
                // A date or time change rebuilds the list only while date filtering is on. The
                // formatted text and the validation message are refreshed every time.
                if (IsFilterDate)
                {
                    UpdateFilteredCollection();
                }

                RaisePropertyChanged(() => FilterDateStartText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterDateStartText => FilterDateStart?.ToString("dd.MM.yyyy");

        private DateTime? _filterDateEnd;
        public DateTime? FilterDateEnd
        {
            get => _filterDateEnd;
            set
            {
                SetProperty(ref _filterDateEnd, value);
                if (IsFilterDate)
                {
                    UpdateFilteredCollection();
                }

                RaisePropertyChanged(() => FilterDateEndText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterDateEndText => FilterDateEnd?.ToString("dd.MM.yyyy");

        private bool _isFilterDate;
        public bool IsFilterDate
        {
            get => _isFilterDate;
            set
            {
                // Turning date filtering on or off always rebuilds the list, because
                // FilterFunction reads this flag for every event.
                SetProperty(ref _isFilterDate, value);
                UpdateFilteredCollection();
            }
        }

        private bool _isFilterTypes;
        public bool IsFilterTypes
        {
            get => _isFilterTypes;
            set
            {
                SetProperty(ref _isFilterTypes, value);
                UpdateFilteredCollection();
            }
        }

        private bool? _isAnyFilterTypesSelected;
        public bool? IsAnyFilterTypesSelected
        {
            get => _isAnyFilterTypesSelected;
            set
            {
                SetProperty(ref _isAnyFilterTypesSelected, value);
                // The flag is raised around the rebuild so that UpdateFilteredCollection does not
                // replace the value just assigned with one recomputed from the individual type
                // selections.
                skipFilterUpdate = true;
                UpdateFilteredCollection();
                skipFilterUpdate = false;
            }
        }

        private DateTime? _filterTimeStart;

        public DateTime? FilterTimeStart
        {
            get => _filterTimeStart;
            set
            {
                SetProperty(ref _filterTimeStart, value);
                if (IsFilterDate)
                {
                    UpdateFilteredCollection();
                }

                RaisePropertyChanged(() => FilterTimeStartText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterTimeStartText => FilterTimeStart?.ToString("HH:mm");

        private DateTime? _filterTimeEnd;

        public DateTime? FilterTimeEnd
        {
            get => _filterTimeEnd;
            set
            {
                SetProperty(ref _filterTimeEnd, value);
                if (IsFilterDate)
                {
                    UpdateFilteredCollection();
                }

                RaisePropertyChanged(() => FilterTimeEndText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterTimeEndText => FilterTimeEnd?.ToString("HH:mm");

        private bool _canSaveToFile;

        public bool CanSaveToFile
        {
            get => _canSaveToFile;
            set => SetProperty(ref _canSaveToFile, value);
        }

        private string _windowTitle;

        public string WindowTitle
        {
            get => _windowTitle;
            set => SetProperty(ref _windowTitle, value);
        }

        private bool _isDeviceBasicInfo;

        public bool IsDeviceBasicInfo
        {
            get => _isDeviceBasicInfo;
            set => SetProperty(ref _isDeviceBasicInfo, value);
        }

        private string _serialNumber;

        public string SerialNumber
        {
            get => _serialNumber;
            set => SetProperty(ref _serialNumber, value);
        }

        private string _hardwareVersion;

        public string HardwareVersion
        {
            get => _hardwareVersion;
            set => SetProperty(ref _hardwareVersion, value);
        }

        private string _firmwareVersion;

        public string FirmwareVersion
        {
            get => _firmwareVersion;
            set => SetProperty(ref _firmwareVersion, value);
        }

        private DeviceType _type;
        public DeviceType Type
        {
            get => _type;
            set => SetProperty(ref _type, value);
        }

        public event Action ChartVisibilityChanged;
        public event Action Closing;
        public event Action CollectionChanged;

        /// <summary>
        /// With device info the name becomes "{Type}_{SerialNumber}_" followed by the local time as
        /// year_month_day_hour_minute_second. Without it, only the timestamp is used.
        /// </summary>
        public string DefaultSaveFileName => $"{(IsDeviceBasicInfo ? $"{Type}_{SerialNumber}_" : string.Empty)}{DateTime.Now:yyyy_MM_dd_HH_mm_ss}";
        /// <summary>
        /// Empty unless all four date and time parts are set and the start is after the end. See
        /// GetInvalidText.
        /// </summary>
        public string InvalidText => GetInvalidText(FilterDateStart, FilterTimeStart, FilterDateEnd, FilterTimeEnd);

        public override string Title => Resource.EventsHistory;

        /// <summary>
        /// Type filtering counts only when it is switched on and at least one type is selected.
        /// Date filtering counts whenever it is switched on.
        /// </summary>
        public bool IsAnyFiltering => (FilteringEventTypes.Any(ft => ft.IsSelected) && IsFilterTypes) || IsFilterDate;
        private bool _isChartVisible;

        public bool IsChartVisible
        {
            get => _isChartVisible;
            set
            {
                // ChartVisibilityChanged is raised after the new value is stored, so handlers read
                // the updated IsChartVisible.
                SetProperty(ref _isChartVisible, value);
                ChartVisibilityChanged.Invoke();
            }
        }

        public IMonitorService MonitorService
        {
            get => _monitorService;
            protected set => SetProperty(ref _monitorService, value);
        }

        public IDevice CurrentHistoryDevice
        {
            get => _currentHistoryDevice;
            protected set => SetProperty(ref _currentHistoryDevice, value);
        }

        private IMonitorService _monitorService;
        private IDevice _currentHistoryDevice;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly ILogService _logService;
        private readonly ISerialPortChecker _serialPortChecker;
        private readonly IHistoryService _historyService;
        private readonly IDeviceService _deviceService;
        private IEventsHistoryChartViewModel _chartViewModel;
        public IEventsHistoryChartViewModel ChartViewModel
        {
            get => _chartViewModel;
            set => SetProperty(ref _chartViewModel, value);
        }

        private IEventsHistoryLogViewModel _logViewModel;

        public IEventsHistoryLogViewModel LogViewModel
        {
            get => _logViewModel;
            set => SetProperty(ref _logViewModel, value);
        }

        private ReadHistoryInputModel historyInputModel;
        private CancellationTokenSource historyToken;

        /// <summary>
        /// The order of steps matters. FilteringEventTypes, ChartViewModel and both event
        /// collections must exist before the IsFilterTypes assignment below, because its setter
        /// runs a full UpdateFilteredCollection.
        /// </summary>
        protected EventsHistoryViewModelBase(IAppConfigurationService appConfigurationService,
            ILogService logService, ISerialPortChecker serialPortChecker,
            IHistoryService historyService, IMonitorService monitorService, IDeviceService deviceService)
        {
            MonitorService = monitorService;
            _appConfigurationService = appConfigurationService;
            _logService = logService;
            _serialPortChecker = serialPortChecker;
            _historyService = historyService;
            _deviceService = deviceService;

            // A strong subscription keeps this view model reachable from the messenger, so theme
            // changes keep reaching it for as long as the subscription lives.
            _messenger.Subscribe<ThemeChangedMessage>(RefreshTheme, MvxReference.Strong);

            InitializeFilteringEventTypes();
            ChartViewModel = Mvx.IoCProvider.IoCConstruct<EventsHistoryChartViewModel>();
            ChartViewModel.EventsHistoryViewModel = this;
            ChartViewModel.AxisMaxZoomed += ChartViewModel_AxisMaxZoomed;
            LogEvents = new List<LogEvent>();
            FilteredLogEvents = new ObservableCollection<LogEvent>();
            SectorCurrent = 0;
            IsReadingHistory = false;
            // The default date window runs from 24 hours before to 24 hours after construction.
            // Because date filtering is still off, these setters do not rebuild the list.
            FilterDateStart = DateTime.Now - new TimeSpan(24, 0, 0);
            FilterDateEnd = DateTime.Now + new TimeSpan(24, 0, 0);
            FilterTimeStart = DateTime.Now;
            FilterTimeEnd = DateTime.Now;
            IsFilterTypes = false;
            WindowTitle = Resource.EventsHistory + " - " + Constants.AppName;
            // -1 marks "no sector accepted yet" for the sequence check in OnHistorySectorReceived.
            _lastSectorNumber = -1;
        }

        private void ChartViewModel_AxisMaxZoomed(Axis axis)
        {
            // Shown as a warning snack bar addressed only to this view model when the chart
            // reports that an axis cannot zoom further.
            var message = new SnackBarMessage(this, SnackBarMessageFactory.WarringMessage(Resource.MaximumZoomLevelReached));
            message.SpecificViewModel = this;
            _messenger.Publish(message);
        }

        private void TestFullEventsPage()
        {
        }

        private void RefreshTheme(ThemeChangedMessage obj)
        {
            // Rebuilding the type list replaces the existing entries, so the current type
            // selections are reset along with the theme.
            InitializeFilteringEventTypes();
            ChartViewModel.ReloadTheme();
        }

        private void InitializeFilteringEventTypes()
        {
            // The callback given to the monitor service runs a full filter rebuild. Any change it
            // reports for a type's selection therefore updates the list at once.
            FilteringEventTypes = new ObservableCollection<MonitorFilteringEventType>(
                MonitorService.GetMonitorFilteringEventTypes(() =>
                {
                    UpdateFilteredCollection();
                }));
        }

        public override async Task CloseCommand()
        {
            // All steps run on the main thread and in this order: the Bluetooth link is closed,
            // both token sources are cancelled so any pending read or dialog stops, then the
            // dialog is closed and Closing is raised last.
            await Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>().ExecuteOnMainThreadAsync(async () =>
            {
                CloseConnection();
                historyToken?.Cancel();
                TokenSource?.Cancel();

                await _navigationService.Close(this);
                Closing?.Invoke();
            }, true);
        }

        public void PauseResumeCommand()
        {
            // The command does nothing when no read is running. The label is set before the flip,
            // so it names the action that becomes available once the new state is in effect.
            if (IsReadingHistory)
            {
                PauseResumeContent = historyInputModel.IsPaused ? Resource.HistoryPause : Resource.HistoryResume;
                // IsPaused lives on the input model that ReadHistory passed to ReadEventsHistory,
                // so the flip takes effect on the read that is currently running.
                historyInputModel.IsPaused = !historyInputModel.IsPaused;
            }
        }

        public void ClearCommand()
        {
            // Resets progress, sector counters and device info, then empties LogEvents before the
            // rebuild. The chart is also given an empty array so it clears.
            ProgressPercent = 0;
            SectorCurrent = 0;
            SectorCount = 0;
            IsDeviceBasicInfo = false;

            LogEvents.Clear();
            UpdateFilteredCollection();
            ChartViewModel?.UpdateDataPlot(new LogEvent[0], true);
        }

        public void AllTypesFilteringCommand()
        {
            // A null (mixed) state is treated as false: the value is set to false and the method
            // runs again, which deselects every type.
            if (!IsAnyFilterTypesSelected.HasValue)
            {
                IsAnyFilterTypesSelected = false;
                AllTypesFilteringCommand();
                return;
            }

            var isSelected = IsAnyFilterTypesSelected.Value;
            // The new collection holds the same item objects, not copies. Assigning it replaces
            // the bound collection so views re-read every IsSelected flag.
            var newTypes = new ObservableCollection<MonitorFilteringEventType>(
                FilteringEventTypes.ToArray());

            for (var i = 0; i < newTypes.Count; i++)
            {
                newTypes[i].IsSelected = isSelected;
            }

            FilteringEventTypes = newTypes;
            RaisePropertyChanged(() => FilteringEventTypes);
            UpdateFilteredCollection();
        }

        public void ExtraFilteringCommand()
        {
            // Opening or closing the panel sets IsExtraFiltering from IsAnyFiltering directly. The
            // rebuild that follows skips its own recomputation so this value is kept.
            IsExtraFilteringVisible = !IsExtraFilteringVisible;
            IsExtraFiltering = IsAnyFiltering;
            if (IsAnyFiltering)
            {
                skipFilterUpdate = true;
                UpdateFilteredCollection();
                skipFilterUpdate = false;
            }
        }

        public void ClearFilterTextCommand()
        {
            FilterText = string.Empty;
        }

        public async void StartConnectionCommand()
        {
            // When a read is running the same command stops it: the flag is cleared, the Bluetooth
            // link is closed and the read token is cancelled.
            if (IsReadingHistory)
            {
                IsReadingHistory = false;
                CloseConnection();
                historyToken.Cancel();
                return;
            }

            // A configuration port that is already in use stops the read before anything is
            // cleared, and an information dialog is shown instead.
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, this, Resource.DeviceIsOccupied,
                    Resource.EventsHistory, false, false);
                return;
            }

            // Both first-try flags are reset so the first dialog of this read is shown as a first
            // attempt.
            _isFirstTry = true;
            _isFirstTryOsmPassword = true;
            CanSaveToFile = true;
            ClearCommand();

            StartReadHistory();
        }

        public async void StartReadHistory()
        {
            PauseResumeContent = Resource.HistoryPause;

            // A new token source is made for each read. TryReadHistory retries and the dialog
            // callbacks both cancel this field.
            historyToken = new CancellationTokenSource();

            // Task.Run unwraps the async delegate, so the await lasts until TryReadHistory and all
            // its retries have finished. CloseConnection then runs whether the read succeeded or
            // failed.
            await Task.Run(() => TryReadHistory(historyToken));
            CloseConnection();
        }

        public async Task TryReadHistory(CancellationTokenSource cancellationToken)
        {
            try
            {
                // ReadHistory is synchronous, so every failure raised while reading comes back
                // here and is caught by the handlers below.
                IsReadingHistory = true;
                TokenSource = new CancellationTokenSource();
                ReadHistory(cancellationToken.Token);
            }
            catch (WrongCodeException exception)
            {
                IsReadingHistory = false;
                _logger.Error($"Wrong pin code {exception}");
                // _codeError makes the next GetSnapCode call ignore the stored code and prompt for
                // a new one. The read then restarts by a recursive call that reuses the current
                // historyToken.
                _codeError = true;
                await TryReadHistory(historyToken);
            }
            catch (DeviceTemporarilyBlockedException exception)
            {
                IsReadingHistory = false;
                _logger.Error($"Device temporarily blocked {exception}");
                _codeError = true;
                // Same retry as a wrong code, but the next password dialog is opened in its
                // blocked-device mode.
                _deviceTemporarilyBlocked = true;
                await TryReadHistory(historyToken);
            }
            catch (WrongOsmPaswordException exception)
            {
                IsReadingHistory = false;
                // If the user cancelled a dialog, historyToken is cancelled and the method returns
                // without retrying. Otherwise the read restarts, and GetOsmPassword or GetOsmData
                // prompts again.
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Wrong OSM password {exception}");
                await TryReadHistory(historyToken);
            }
            catch (OsmConnectionDataException exception)
            {
                IsReadingHistory = false;
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Wrong OSM data {exception}");
                await TryReadHistory(historyToken);
            }
            catch (ConnectionException exception)
            {
                IsReadingHistory = false;
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Connection failed {exception}");
                // Connection, port and OSM client failures end the read with a dialog and do not
                // retry. If the read was cancelled, no dialog is shown.
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                    Resource.ConnectionFailed,
                    Resource.EventsHistory, false, true);
            }
            catch (SerialPortException exception)
            {
                IsReadingHistory = false;
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Cannot start connection on selected port {exception}");
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                    Resource.PortConnectionFailed,
                    Resource.EventsHistory, false, true);
            }
            catch (NotSupportedDeviceException exception)
            {
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Device is not supported {exception}");
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                    Resource.DeviceIsNotSupported,
                    Resource.EventsHistory, false, false);
            }
            catch (OsmClientException exception)
            {
                IsReadingHistory = false;
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"OSM client exception \"{exception.Message}\" {exception}");
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                    Resource.OsmConnectionError,
                    Resource.EventsHistory, false, true);
            }
            catch (HistoryOverridenException)
            {
                // The history was overwritten on the device during the read. The read is treated
                // as finished, with progress shown as complete, and no dialog.
                IsReadingHistory = false;
                ProgressPercent = 100;
                return;
            }
            catch (Exception exception)
            {
                IsReadingHistory = false;
                if (cancellationToken.Token.IsCancellationRequested)
                {
                    return;
                }
                _logger.Error($"Problem with reading events history {exception}");
                await DialogAssistant.ShowInfoDialog(_navigationService, this,
                    Resource.ProblemWithReadingEventsHistory,
                    Resource.EventsHistory, false, true);
            }
        }



        public void UpdateFilteredCollection(int eventsInserted = -1, bool fromFile = false)
        {
            LogEvent[] newData;
            if (eventsInserted != -1)
            {
                // Incremental path: the first eventsInserted items of LogEvents are the ones just
                // prepended. They are filtered and reversed, and each is inserted at index 0, so
                // the last one in eventsToAdd ends up at the top.
                var eventsToAdd = LogEvents.Take(eventsInserted).Where(FilterFunction).Reverse().ToArray();
               
                var previousTop = FilteredLogEvents.FirstOrDefault();
                // Starting from the current top item's date lets new events that share its date
                // join its group id instead of opening a new group.
                var lastDate = previousTop?.GroupDate ?? DateTime.MinValue;
                for (var i = 0; i < eventsToAdd.Length; i++)
                {
                    var le = eventsToAdd[i];
                    le.IsGroupStarter = false;
                    // The top item of each date run in the displayed list is the last item of that
                    // run in eventsToAdd. So when the date changes at i, the item at i-1 becomes a
                    // starter. Example: top item dated D1, new events a(D1), b(D1), c(D2): a and b
                    // keep the current id, c opens a new id, and b is marked as a starter.
                    if (lastDate != le.GroupDate)
                    {
                        if (i > 0)
                        {
                            eventsToAdd[i - 1].IsGroupStarter = true;
                        }
                        lastDate = le.GroupDate;
                        _groupId++;
                    }
                    le.Group.GroupId = _groupId;

                    FilteredLogEvents.Insert(0, le);
                }

                if (eventsToAdd.Length > 0)
                {
                    // The old top item loses its starter mark when the first new event shares its
                    // date, because that group's top has moved above it. The last new event is
                    // always a starter because it is now the top item.
                    if (previousTop != null && previousTop.GroupDate == eventsToAdd[0].GroupDate)
                    {
                        previousTop.IsGroupStarter = false;
                    }
                    eventsToAdd[eventsToAdd.Length - 1].IsGroupStarter = true;
                }

                // The incremental path updates the collection in place and does not raise
                // CollectionChanged. The full rebuild below does raise it.
                RaisePropertyChanged(() => FilteredLogEvents);
                ChartViewModel?.UpdateDataPlot(FilteredLogEvents, fromFile);
                return;
            }

            newData = LogEvents.Where(FilterFunction).ToArray();
            var newDataList = new List<LogEvent>();

            // The tri-state is written to the backing field and not through the property, because
            // the setter would call this method again. true means all types are selected, null
            // some, false none.
            if (!skipFilterUpdate)
            {
                if (FilteringEventTypes.All(ft => ft.IsSelected))
                {
                    _isAnyFilterTypesSelected = true;
                }
                else if (FilteringEventTypes.Any(ft => ft.IsSelected))
                {
                    _isAnyFilterTypesSelected = null;
                }
                else
                {
                    _isAnyFilterTypesSelected = false;
                }

                RaisePropertyChanged(() => IsAnyFilterTypesSelected);

                var isAnyFilterTypesSelected = _isAnyFilterTypesSelected;
                var canShowExtraFilter = (isAnyFilterTypesSelected != false && IsFilterTypes) || IsFilterDate;
                IsExtraFiltering = canShowExtraFilter;
            }
            var lastDateTime = DateTime.MinValue;
            // Full path: the first event of each run of equal GroupDate is marked as a starter and
            // given a new group id. For dates D1, D1, D2, the first and third events are starters,
            // and the first two share one id.
            for (var i = 0; i < newData.Length; i++)
            {
              
                var le = newData[i];
                le.IsGroupStarter = false;
                if (lastDateTime != le.GroupDate)
                {
                    le.IsGroupStarter = true;
                    lastDateTime = le.GroupDate;
                    _groupId++;
                }
                le.Group.GroupId = _groupId;
                newDataList.Add(le);
            }

            // A new collection replaces the old one instead of being filled in place, so bindings
            // and the chart both receive the complete filtered list.
            FilteredLogEvents = new ObservableCollection<LogEvent>(newDataList);
            ChartViewModel?.UpdateDataPlot(FilteredLogEvents, fromFile);
            CollectionChanged?.Invoke();
        }

        private void ReadHistory(CancellationToken token)
        {
            var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
            // Sequence tracking and the raw-byte buffer are reset for each read, so a saved log
            // holds only the bytes of the latest read.
            _lastSectorNumber = -1;
            _fifoMap = new List<byte>();

            // Everything ReadEventsHistory needs is carried by this model: the cancellation token,
            // first-try state, progress and prompt callbacks, and the sector, info and device
            // callbacks. The prompt callbacks run on the caller's thread and post their dialogs to
            // the main thread.
            historyInputModel = new ReadHistoryInputModel
            {
                Token = historyToken.Token,
                IsFirstTryConnection = _isFirstTry,
                ConnectionFeedback = new ConnectionFeedbackModel
                {
                    UpdateStepNumber = e =>
                    {
                    },
                    ChangeProgressValue = e =>
                    {
                        ProgressPercent = e;
                    },
                    ReceivedMessageFromDevice = () => { },
                    GetSnapCode = async (serialNumber, deviceType) =>
                    {
                        // After a code error the stored code is skipped so a known-bad value is
                        // not sent again. A null result from the configuration has the same effect
                        // and leads to the dialog.
                        var code = _codeError
                            ? null
                            : _appConfigurationService.GetServiceOrInstallerCode(serialNumber, deviceType);
                        if (code == null)
                        {
                            await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                            {
                                var passwordParams = new PasswordDialogParams
                                {
                                    SerialNumber = serialNumber.ToString(),
                                    IsFirstTry = _isFirstTry,
                                    DialogType = _deviceTemporarilyBlocked
                                        ? PasswordDialogType.DeviceTemporarilyBlocked
                                        : PasswordDialogType.ServiceOrInstallerCode,
                                    DeviceType = deviceType
                                };

                                var model = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                                model.HostingModel = this;
                                var passwordDialog = await _navigationService.Navigate(model, passwordParams, null,
                                    token);
                                // A null dialog result cancels the read, and the code stays null.
                                // The second argument true to ExecuteOnMainThreadAsync makes the
                                // await wait for the dialog to close.
                                if (passwordDialog == null)
                                {
                                    historyToken.Cancel();
                                }
                                else
                                {
                                    code = passwordDialog.DeviceCode;
                                }

                                _isFirstTry = false;
                            }, true);
                        }
                        else
                        {
                            // A code found in configuration is written back for this serial number
                            // and device type. A code typed in the dialog is not saved here.
                            _appConfigurationService.SetServiceOrInstallerCode(serialNumber, deviceType, code);
                        }

                        // The error flags are cleared once a code is handed out, so a later retry
                        // uses the stored code again unless a new failure sets them.
                        _codeError = false;
                        _deviceTemporarilyBlocked = false;
                        return code;
                    },
                    GetOsmData = async ex =>
                    {
                        var extraInfo = string.Empty;
                        // The failure that led to this request chooses the extra hint shown in the
                        // OSM data dialog. Other exception types, or null, show no hint.
                        if (ex is ConnectionException)
                        {
                            extraInfo = Resource.ProblemWithSerialNumber;
                        }
                        else if (ex is WrongCodeException)
                        {
                            extraInfo = Resource.InvalidAccessCode;
                        }
                        else if (ex is DeviceTemporarilyBlockedException)
                        {
                            extraInfo = Resource.DeviceIsTemporarilyBlocked;
                        }

                        OsmDataModel osmData = null;
                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            // The dialog is pre-filled with the serial number, device code and
                            // device type from configuration. It returns null osmData if the user
                            // cancels, and cancels the read in that case.
                            var passwordParams = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmData,
                                IsFirstTry = _isFirstTry,
                                SerialNumber = _appConfigurationService.GetOsmSerial(),
                                DeviceCode = _appConfigurationService.GetOsmDeviceCode(),
                                OsmDeviceType = _appConfigurationService.GetOsmDeviceType()
                            };

                            var model = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            model.ExtraInfo = extraInfo;
                            model.HostingModel = this;
                            var passwordDialog = await _navigationService.Navigate(model, passwordParams, null, token);
                            if (passwordDialog == null)
                            {
                                historyToken.Cancel();
                            }
                            else
                            {
                                osmData = new OsmDataModel
                                {
                                    DeviceCode = passwordDialog.DeviceCode,
                                    SerialNumber = passwordDialog.SerialNumber
                                };
                            }

                            _isFirstTry = false;
                        }, true);
                        return osmData;
                    },
                    GetOsmPassword = async () =>
                    {
                        string result = null;

                        await AsyncDispatcher.ExecuteOnMainThreadAsync(async () =>
                        {
                            var passwordParams = new PasswordDialogParams
                            {
                                DialogType = PasswordDialogType.OsmPassword,
                                IsFirstTry = _isFirstTryOsmPassword,
                                Password = _appConfigurationService.GetOsmPassword()
                            };

                            var model = Mvx.IoCProvider.IoCConstruct<PasswordDialogViewModel>();
                            model.HostingModel = this;
                            var passwordDialog =
                                await _navigationService.Navigate(model, passwordParams, null, token);
                            if (passwordDialog == null)
                            {
                                historyToken.Cancel();
                            }
                            else
                            {
                                result = passwordDialog.Password;
                            }

                            // The first-try flag for the OSM password is cleared after the first
                            // prompt, whether the user confirmed or cancelled.
                            _isFirstTryOsmPassword = false;
                        }, true);
                        return result;
                    }
                },
                OnHistorySectorReceived = OnHistorySectorReceived,
                OnHistoryInfoReceived = e =>
                {
                    // SectorCount is the upper bound that SectorCurrent counts toward in
                    // OnHistorySectorReceived.
                    SectorCount = e.SectorsCount;
                },
                OnDeviceBasicInfoReceived = OnDeviceBasicInfoReceived
            };

            // The log service is reset before each read, so events left from an earlier read are
            // not mixed into this one.
            _logService.Reset();
            connectionService.ReadEventsHistory(historyInputModel);
            // The call to ReadEventsHistory blocks until the read ends, so this line runs only
            // after a normal finish. On an exception, TryReadHistory clears the flag instead.
            IsReadingHistory = false;
        }

        private void OnDeviceBasicInfoReceived(DeviceBasicInfo deviceBasicInfo)
        {
            // Shared by live reads and by GetDataFromLogFile. _fifoVersion is taken from the info
            // object whichever caller supplies it.
            Type = deviceBasicInfo.Type;
            SerialNumber = deviceBasicInfo.SerialNumber;
            HardwareVersion = deviceBasicInfo.HardwareVersion;
            FirmwareVersion = deviceBasicInfo.FirmwareVersion;
            _fifoVersion = deviceBasicInfo.FifoVersion;
            IsDeviceBasicInfo = true;
        }

        private bool FilterFunction(LogEvent e)
        {
            // Every enabled filter must pass. Text matching is a case-insensitive substring test,
            // and an empty or whitespace filter text matches everything.
            var foundInDateRange = true;
            if (!string.IsNullOrWhiteSpace(_filterText))
            {
                foundInDateRange &= e.Text.ToLower().Contains(_filterText.ToLower());
            }

            if (IsFilterDate)
            {
                // The date picker supplies the day and the time picker the time of day. For
                // example, a start date of any day with a start time of 08:30 gives that day at
                // 08:30. A missing part leaves that bound open.
                var start = FilterDateStart.HasValue && FilterTimeStart.HasValue
                    ? FilterDateStart.Value.Date.Add(FilterTimeStart.Value.TimeOfDay)
                    : DateTime.MinValue;
                var end = FilterDateEnd.HasValue && FilterTimeEnd.HasValue
                    ? FilterDateEnd.Value.Date.Add(FilterTimeEnd.Value.TimeOfDay)
                    : DateTime.MaxValue;
                foundInDateRange &= e.DateTime >= start;
                foundInDateRange &= e.DateTime <= end;
            }

            if (IsFilterTypes)
            {
                // An event whose class has no entry in the type list is never removed by type
                // filtering. SingleOrDefault throws InvalidOperationException if two entries share
                // a class.
                var selectedType = FilteringEventTypes.SingleOrDefault(eventType => eventType.EventClass == e.EventClass);
                if (selectedType != null)
                {
                    foundInDateRange &= selectedType.IsSelected;
                }
            }

            return foundInDateRange;
        }

        private bool OnHistorySectorReceived(HistoryLogicalSector sector)
        {
            // A device object is created only when the sector's device type differs from the
            // current one. The same object is also handed to the history service.
            if (CurrentHistoryDevice == null || CurrentHistoryDevice.Type != sector.Device)
            {
                CurrentHistoryDevice = _deviceService.CreateNewDevice(sector.Device);
                _historyService.CurrentHistoryDevice = CurrentHistoryDevice;
            }
            var result = true;
            // int.MaxValue stands for a sector without page data. It can pass the check below only
            // when it is the first sector of the read.
            int sectorNumber = int.MaxValue;
            try
            {
                _logService.LoadEventsListForDevice(sector.Device);
                _historyService.CheckPageCrc(sector);
                sectorNumber = sector.PageData != null ? sector.PageData.SequentialNumber : int.MaxValue;

                // Sectors are accepted only in strictly descending sequence. For example, after
                // sector 40 only 39 is accepted, and 41 or 38 goes to the else branch.
                if ((_lastSectorNumber == -1 || sectorNumber == _lastSectorNumber - 1))
                {
                    var newEvents = _historyService.ProcessHistoryPage(sector);

                    // The page events are walked in reverse, and each resulting log event is
                    // inserted at index 0, which reverses the order the loop produced.
                    var baseEvents = newEvents.AsEnumerable().Reverse();

                    List<LogEvent> eventsInserted = new List<LogEvent>();
                    foreach (var baseEvent in baseEvents)
                    {
                        var t = _logService.GetEventName(baseEvent, EventsDirection.Reversed);
                        // A null or empty result from GetEventName adds nothing for that event.
                        if (t == null || !t.Any())
                        {
                            continue;
                        }

                        foreach (var logEvent in t)
                        {
                            eventsInserted.Insert(0, logEvent);
                        }
                    }


                    // LogEvents is bound to the view, so it is changed on the GUI thread. The
                    // incremental update below reads the same prefix that was inserted here.
                    WindowHelper.ExecuteOnGuiThread(() =>
                    {
                        LogEvents.InsertRange(0, eventsInserted);
                    });

                    // The counter stops at SectorCount, so progress never goes past the reported
                    // total.
                    if (SectorCurrent < SectorCount)
                    {
                        SectorCurrent++;
                    }

                    if (sector.RawData != null)
                    {
                        _fifoMap.AddRange(sector.RawData);
                    }

                 
                    WindowHelper.ExecuteOnGuiThread(() =>
                    {
                        UpdateFilteredCollection(eventsInserted.Count);
                    });
                    _lastSectorNumber = sectorNumber;
                }
                else
                {
                    // For an out-of-sequence sector, false is returned and the sector's events are
                    // not processed. GetEventName is called with null, and any events it returns
                    // are prepended and shown.
                    result = false;

                    var eventsInserted = 0;
                    var leftEvents = _logService.GetEventName(null, EventsDirection.Reversed);
                    if (leftEvents != null && leftEvents.Any())
                    {
                        WindowHelper.ExecuteOnGuiThread(() =>
                        {
                            foreach (var leftEvent in leftEvents)
                            {
                                LogEvents.Insert(0, leftEvent);
                                eventsInserted++;
                            }
                            UpdateFilteredCollection(eventsInserted);
                        });
                    }
                }

            }
            catch (HistoryOverridenException exception)
            {
                _logger.Error($"History sector was overriden during reading history: {exception}");
                IsReadingHistory = false;
                ProgressPercent = 100;
                // The exception is rethrown so it ends ReadEventsHistory and reaches
                // TryReadHistory, which also treats it as the end of the read.
                throw;
            }
            catch (WrongCrcException exception)
            {
                _logger.Error($"Wrong crc for history sector {sector.PageData.SequentialNumber}: {exception}");
                // A CRC or any other error for one sector is logged and reported as false. The
                // read itself goes on.
                result = false;
            }
            catch (Exception exception)
            {
                _logger.Error($"Error reading history sector {sector.PageData.SequentialNumber}: {exception}");
                result = false;
            }
            return result;
        }
        

        public IEnumerable<LogEvent> GetDataFromLogFile(string fileData)
        {
            if (fileData == null)
            {
                return new LogEvent[0];
            }

            // Only the text before the first ';' is parsed, as '#'-separated blocks. The writer's
            // format gives "Type/Serial#FW/HW#Type#FifoVersion#Base64#;". For example,
            // "X/12#1.0/2.0#X#3#AAEC#;" splits into six blocks, the last one empty.
            var firstCharLoc = fileData.IndexOf(';');
            if (firstCharLoc >= 0)
            {
                var splittedBlocks = fileData.Substring(0, firstCharLoc).Split('#');

                if (splittedBlocks.Length > 1)
                {
                    //First block: Device Type and Serial number
                    //Second block: FW and HW version
                    var deviceBlock = splittedBlocks[0].Split('/');
                    var deviceType = string.Empty;
                    var serial = string.Empty;
                    // A block without '/' leaves both of its values empty. An empty device type
                    // can still be filled from the third block below.
                    if (deviceBlock.Length >= 2)
                    {
                        deviceType = deviceBlock[0];
                        serial = deviceBlock[1];
                    }

                    var firmwareBlock = splittedBlocks[1].Split('/');
                    var fw = string.Empty;
                    var hw = string.Empty;
                    if (firmwareBlock.Length >= 2)
                    {
                        fw = firmwareBlock[0];
                        hw = firmwareBlock[1];
                    }

                    // At least five blocks are needed to reach the FIFO data. With fewer, an empty
                    // list is returned and device info is not updated. int.Parse and
                    // FromBase64String throw FormatException on malformed text.
                    if (splittedBlocks.Length > 4)
                    {
                        if (string.IsNullOrEmpty(deviceType))
                        {
                            deviceType = splittedBlocks[2];
                        }

                        var fifoVersion = int.Parse(splittedBlocks[3]);
                        var decoded = Convert.FromBase64String(splittedBlocks[4]);

                        var deviceEnumType = _deviceService.GetDeviceTypeFromString(deviceType);
                        OnDeviceBasicInfoReceived(new DeviceBasicInfo
                        {
                            FirmwareVersion = fw,
                            HardwareVersion = hw,
                            SerialNumber = serial,
                            Type = deviceEnumType
                        });

                        if (decoded == null || decoded.Length == 0)
                        {
                            return new LogEvent[0];
                        }

                        // The saved raw bytes are decoded again with the FIFO version recorded in
                        // the file, and the result is turned into log events for the parsed device
                        // type.
                        var historyParser = new HistoryParser(fifoVersion, false);

                        historyParser.Feed(decoded, fifoVersion);

                        return ParseAllEventsToLogEvents(historyParser.HistoryEvents, deviceEnumType);
                    }
                }
            }

            return new LogEvent[0];
        }
        
        private IEnumerable<LogEvent> ParseAllEventsToLogEvents(IEnumerable<MonitorEventBase> baseEvents,
            DeviceType type)
        {
            // This is an iterator, so the events list is loaded and each event is translated only
            // when the result is first enumerated, not when the method is called.
            _logService.LoadEventsListForDevice(type);
            foreach (var baseEvent in baseEvents)
            {
                var t = _logService.GetEventName(baseEvent, EventsDirection.Reversed);

                if (t != null)
                {
                    foreach (var logEvent in t)
                    {
                        yield return logEvent;
                    }
                }
            }
        }
        
        public byte[] GetLogBytesForEncryption()
        {
            if (_fifoMap == null)
            {
                return new byte[0];
            }

            var logSb = new StringBuilder();

            // The write order matches the parse order in GetDataFromLogFile: type/serial,
            // firmware/hardware, type, FIFO version, then the Base64 raw bytes. The trailing '#'
            // before ';' gives the reader an empty sixth block.
            logSb.Append($"{Type}/{SerialNumber}#");
            logSb.Append(FirmwareVersion + "/" + HardwareVersion + "#");
            logSb.Append($"{Type}#");
            logSb.Append($"{_fifoVersion}#");
            var fifoBase64 = _fifoMap.ToArray() ?? new byte[0];

            logSb.Append(Convert.ToBase64String(fifoBase64) + "#");
            logSb.Append(";");

            logSb.Append(RtfBase + "Created with VALNOTEC Config}");

            var logText = logSb.ToString();
            // Encoding.Default depends on the runtime and system, so the byte encoding of the text
            // can differ between machines.
            return System.Text.Encoding.Default.GetBytes(logText);
        }

        private async void CloseConnection()
        {
            // Only Bluetooth connections are closed here. EndConnection runs on a worker thread,
            // and any exception it throws is ignored.
            if (_appConfigurationService.GetConnectionType() == ConnectionType.Bluetooth)
            {
                var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();
                try
                {
                    await Task.Run(() =>
                    {
                        connectionService.EndConnection(true);
                    });
                }
                catch
                {
                    // ignored
                }
            }
        }

        private string GetInvalidText(DateTime? filterDateStart, DateTime? filterTimeStart, DateTime? filterDateEnd, DateTime? filterTimeEnd)
        {
            if (!filterDateStart.HasValue || !filterTimeStart.HasValue || !filterDateEnd.HasValue || !filterTimeEnd.HasValue)
            {
                return string.Empty;
            }

            // Each bound combines a date with a time of day, as in FilterFunction. For example,
            // start 10:00 and end 09:00 on the same day give InvalidDate, while equal bounds are
            // valid.
            var startTime = filterDateStart.Value.Date.Add(filterTimeStart.Value.TimeOfDay);
            var endTime = filterDateEnd.Value.Date.Add(filterTimeEnd.Value.TimeOfDay);
            if (startTime.CompareTo(endTime) <= 0)
            {
                return string.Empty;
            }

            return Resource.InvalidDate;

        }
    }
}
