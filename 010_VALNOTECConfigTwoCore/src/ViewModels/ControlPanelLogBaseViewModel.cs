/*
 * Keeps a filtered, grouped view of the monitor service's log events and adds newly received
 * events to it in batches. Every filter setter ends in UpdateFilteredCollection, which asks the
 * service for the events that pass FilterFunction, numbers them into groups by GroupDate and
 * replaces LogEvents. Incoming events go into a queue that is drained at once when at least 100 ms
 * have passed since the last immediate drain; otherwise a one-shot timer drains it later on the
 * main thread. The skipFilterUpdate flag lets a caller refilter without recomputing the tri-state
 * select-all value from the type selections.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.Base;
using MvvmCross.Plugin.Messenger;
using Resource = GaltaLio.Resources.Resource;
using Timer = System.Threading.Timer;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class ControlPanelLogBaseViewModel : BaseViewModel, IControlPanelLogViewModel
    {
        /// <summary>
        /// Batching window in milliseconds used by ReceivedLogEvent both as the minimum gap for an
        /// immediate drain and as the timer delay.
        /// </summary>
        private readonly int revieveTimeDiff = 100;

        /// <summary>
        /// Replaced wholesale by UpdateFilteredCollection and appended to in place by
        /// UpdateQueuedEvents.
        /// </summary>
        private IList<LogEvent> _logEvents;
        public IList<LogEvent> LogEvents
        {
            get { return _logEvents; }
            set
            {
                SetProperty(ref _logEvents, value);
            }
        }

        private ObservableCollection<MonitorFilteringEventType> _filteringEventTypes;
        public ObservableCollection<MonitorFilteringEventType> FilteringEventTypes
        {
            get { return _filteringEventTypes; }
            set
            {
                SetProperty(ref _filteringEventTypes, value);
            }
        }

        private bool _isExtraFiltering;
        public bool IsExtraFiltering
        {
            get => _isExtraFiltering;
            set 
            { 
                SetProperty(ref _isExtraFiltering, value); 
            }
        }

        private bool _isExtraFilteringVisible;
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

        private bool? _isAutoScroll = true;
        public bool? IsAutoScroll
        {
            get => _isAutoScroll;
            set
            {
                SetProperty(ref _isAutoScroll, value);
            }
        }

        private string _filterText;
        public string FilterText
        {
            get => _filterText;
            set
            {
                // Returning early keeps a repeated assignment of the same text from running a full
                // refilter.
                if (_filterText == value)
                    return;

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
                // Changes to the range refilter only while date filtering is on, but the formatted
                // text and InvalidText are re-raised either way because they derive from this
                // value.
                if (IsFilterDate)
                    UpdateFilteredCollection();
                RaisePropertyChanged(() => FilterDateStartText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterDateStartText
        {
            get
            {
                var date = FilterDateStart;
                if (date == null)
                    return null;
                return ((DateTime)date).ToString("dd.MM.yyyy");
            }
        }

        private DateTime? _filterDateEnd;

        public DateTime? FilterDateEnd
        {
            get => _filterDateEnd;
            set
            {
                SetProperty(ref _filterDateEnd, value);
                if (IsFilterDate)
                    UpdateFilteredCollection();
                RaisePropertyChanged(() => FilterDateEndText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterDateEndText
        {
            get
            {
                var date = FilterDateEnd;
                if (date == null)
                    return null;
                return ((DateTime)date).ToString("dd.MM.yyyy");
            }
        }

        private bool _isFilterDate;
        public bool IsFilterDate
        {
            get => _isFilterDate;
            set
            {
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
                // Without the flag, UpdateFilteredCollection would recompute the tri-state from
                // the items' current selections and overwrite the value just assigned.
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
                    UpdateFilteredCollection();
                RaisePropertyChanged(() => FilterTimeStartText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterTimeStartText
        {
            get
            {
                var date = FilterTimeStart;
                if (date == null)
                    return null;
                return ((DateTime)date).ToString("HH:mm");
            }
        }

        private DateTime? _filterTimeEnd;

        public DateTime? FilterTimeEnd
        {
            get => _filterTimeEnd;
            set
            {
                SetProperty(ref _filterTimeEnd, value);
                if (IsFilterDate)
                    UpdateFilteredCollection();
                RaisePropertyChanged(() => FilterTimeEndText);
                RaisePropertyChanged(() => InvalidText);
            }
        }

        public string FilterTimeEndText
        {
            get
            {
                var date = FilterTimeEnd;
                if (date == null)
                    return null;
                return ((DateTime)date).ToString("HH:mm");
            }
        }

        /// <summary>
        /// Filled from ReceivedDeviceBasicInfoMessage and used only to prefix DefaultSaveFileName.
        /// </summary>
        private DeviceType Type;
        private string SerialNumber;

        protected IMonitorService MonitorService;

        protected string DefaultSaveFileName
        {
            get
            {
                // With a serial number the name is Type_Serial_ followed by the timestamp; with a
                // null or empty serial it is the timestamp alone.
                return $"{(!string.IsNullOrEmpty(SerialNumber) ? $"{Type}_{SerialNumber}_" : string.Empty)}{DateTime.Now:yyyy_MM_dd_hh_mm_ss}";
            }
        }

        /// <summary>
        /// While true, UpdateFilteredCollection leaves _isAnyFilterTypesSelected and
        /// IsExtraFiltering untouched.
        /// </summary>
        private bool skipFilterUpdate;
        private Queue<LogEvent> revievedEvents;
        /// <summary>
        /// Time of the last immediate drain; a timer-driven drain does not update it.
        /// </summary>
        private DateTime lastRecieveTime;

        /// <summary>
        /// One-shot timer; each Change call restarts its countdown, so a burst keeps pushing the
        /// drain back.
        /// </summary>
        private Timer _queueRefreshTimer;

        protected ControlPanelLogBaseViewModel(IMonitorService monitorService)
        {
            MonitorService = monitorService;

            // Must run before the setters below, because IsFilterTypes calls
            // UpdateFilteredCollection, which iterates FilteringEventTypes.
            InitFilteringEventTypes();
            LogEvents = new ObservableCollection<LogEvent>();
            revievedEvents = new Queue<LogEvent>(100);
            lastRecieveTime = DateTime.Now;

            // Date parts give yesterday and tomorrow, and both time parts are now, so the combined
            // default range runs from now minus 24 hours to now plus 24 hours.
            FilterDateStart = DateTime.Now - new TimeSpan(24, 00, 00);
            FilterDateEnd = DateTime.Now + new TimeSpan(24, 00, 00);
            FilterTimeStart = DateTime.Now;
            FilterTimeEnd = DateTime.Now;
            IsFilterTypes = false;

            // Created stopped; it fires only after ReceivedLogEvent arms it with Change.
            _queueRefreshTimer = new Timer(UpdateQueueOnTimer, null, Timeout.Infinite, Timeout.Infinite);

            // Strong references keep these handlers registered for as long as the tokens are held.
            _subscriptionTokens.Add(_messenger.Subscribe<ReceivedDeviceBasicInfoMessage>(
                ReceivedDeviceBasicInfo, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ThemeChangedMessage>(
                RefreshTheme, MvxReference.Strong));

            ActionDisplayError = null;
        }

        private void RefreshTheme(ThemeChangedMessage obj)
        {
            InitFilteringEventTypes();
        }

        /// <summary>
        /// Rebuilds the type list from the service, handing UpdateFilteredCollection over as a
        /// callback; a theme change replaces the whole collection this way.
        /// </summary>
        private void InitFilteringEventTypes()
        {
            FilteringEventTypes = new ObservableCollection<MonitorFilteringEventType>(
                MonitorService.GetMonitorFilteringEventTypes(UpdateFilteredCollection));
        }

        public void ClearFilterTextCommand()
        {
            FilterText = string.Empty;
        }


        /// <summary>
        /// Clear works in place, so the property does not change reference and LogEvents has to be
        /// raised explicitly before the service's store is cleared too.
        /// </summary>
        public void ClearCommand()
        {
            LogEvents.Clear();
            RaisePropertyChanged(() => LogEvents);
            MonitorService.ClearLogEvents();
        }

        private void ReceivedDeviceBasicInfo(ReceivedDeviceBasicInfoMessage message)
        {
            Type = message.Type;
            SerialNumber = message.SerialNumber;
        }

        public void AllTypesFilteringCommand()
        {
            // A partial selection (null) is treated as "clear all": it is set to false, and the
            // recursive call then runs with a non-null state and ends.
            if (IsAnyFilterTypesSelected == null)
            {
                IsAnyFilterTypesSelected = false;
                AllTypesFilteringCommand();
                return;
            }

            var state = (bool)IsAnyFilterTypesSelected;
            // The new collection wraps the same item objects, and assigning it changes the
            // reference so bindings refresh.
            var types = new ObservableCollection<MonitorFilteringEventType>(FilteringEventTypes.ToArray());
            for (int i=0; i<types.Count; i++)
            {
                types[i].IsSelected = state;
            }

            FilteringEventTypes = types;
            RaisePropertyChanged(() => FilteringEventTypes);
            UpdateFilteredCollection();
        }

        public void ExtraFilteringCommand()
        {
            IsExtraFilteringVisible = !IsExtraFilteringVisible;

            // && binds tighter than ||: active when the type filter is on with at least one type
            // selected, or when the date filter is on.
            var extraFilteringActive = FilteringEventTypes.Any(ft => ft.IsSelected) && IsFilterTypes
                || IsFilterDate;
            IsExtraFiltering = extraFilteringActive;

            if (extraFilteringActive)
            {
                skipFilterUpdate = true;
                UpdateFilteredCollection();
                skipFilterUpdate = false;
            }
        }

        protected void UpdateFilteredCollection()
        {
            var logEvents = MonitorService.GetLogEvents(FilterFunction);
            var list = new List<LogEvent>();

            if (!skipFilterUpdate)
            {
                // All selected gives true, some give null and none give false; an empty type list
                // counts as all selected. The field is written directly because the property
                // setter would call this method again.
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
                var extraFilteringActive = _isAnyFilterTypesSelected != false && IsFilterTypes
                    || IsFilterDate;
                IsExtraFiltering = extraFilteringActive;
            }

            // Runs of equal GroupDate share one id, starting at 0; for dates A, A, B, A the ids
            // are 0, 0, 1, 2, so the numbering depends on the order the service returns.
            var currentTime = DateTime.MinValue;
            var index = -1;
            foreach (var e in logEvents)
            {
                if (currentTime != e.GroupDate)
                {
                    currentTime = e.GroupDate;
                    index++;
                }

                e.Group.GroupId = index;
                list.Add(e);
            }

            LogEvents = new ObservableCollection<LogEvent>(list);
            // Raised only after a full refilter, not when UpdateQueuedEvents appends events.
            CollectionChanged?.Invoke();
        }
        
        private bool FilterFunction(LogEvent e)
        {
            bool res = true;
            // The text match is a case-insensitive substring test, and blank or whitespace-only
            // text turns it off.
            if (!string.IsNullOrWhiteSpace(_filterText))
            {
                res &= e.Text.ToLower().Contains(_filterText.ToLower());
            }
            if (IsFilterDate && FilterDateStart != null && FilterTimeStart != null &&
                FilterDateEnd != null && FilterTimeEnd != null)
            {
                // The range joins the date part of FilterDate* with the time-of-day part of
                // FilterTime*. Example: start date 01.03 and start time 14:30 give a start of
                // 01.03 14:30. Both ends are inclusive. The range applies only while all four
                // values are set.
                var start = ((DateTime)FilterDateStart).Date + ((DateTime)FilterTimeStart).TimeOfDay;
                var end = ((DateTime)FilterDateEnd).Date + ((DateTime)FilterTimeEnd).TimeOfDay;

                res &= e.DateTime >= start;
                res &= e.DateTime <= end;
            }
            if (IsFilterTypes)
            {
                // An event whose class has no entry passes the type filter; two entries with the
                // same EventClass make SingleOrDefault throw.
                var eventLevel = FilteringEventTypes.SingleOrDefault(eventType
                    => eventType.EventClass == e.EventClass);
                if (eventLevel != null)
                {
                    res &= eventLevel.IsSelected;
                }
            }

            return res;
        }


        /// <summary>
        /// Example: the last drain was long ago, so an event at 0 ms drains at once. Events at 30
        /// ms and 60 ms are only queued, re-arming the timer each time, and with no further events
        /// the timer drains both at about 160 ms.
        /// </summary>
        protected virtual void ReceivedLogEvent(ReceivedSingleEventMessage message)
        {
            revievedEvents.Enqueue(message.LogEvent);

            if ((DateTime.Now - lastRecieveTime).TotalMilliseconds >= revieveTimeDiff)
            {
                // The pending timer is stopped because the queue is being drained right now.
                _queueRefreshTimer.Change(Timeout.Infinite, Timeout.Infinite);
                UpdateQueuedEvents();
                lastRecieveTime = DateTime.Now;
            }
            else
                _queueRefreshTimer.Change(revieveTimeDiff, Timeout.Infinite);
        }

        /// <summary>
        /// Timer callbacks run on a thread-pool thread, so the drain is marshalled to the main
        /// thread, where the bound LogEvents collection is changed.
        /// </summary>
        private void UpdateQueueOnTimer(object args) => 
            InvokeOnMainThread(UpdateQueuedEvents, true);

        /// <summary>
        /// Drains the whole queue. Events that fail FilterFunction are discarded rather than kept.
        /// Accepted events continue the numbering from the last item in the list: if that item is
        /// group 3 with date D, a new event with date D gets 3 and one with another date gets 4. An
        /// empty list starts at 0.
        /// </summary>
        private async void UpdateQueuedEvents()
        {
            while (revievedEvents.Count > 0)
            {
                LogEvent e = revievedEvents.Dequeue();
                if (FilterFunction(e))
                {
                    long groupId = 0;
                    if (LogEvents.Any())
                    {
                        var array = LogEvents.OfType<LogEvent>().ToArray();
                        groupId = array.Last().Group.GroupId;
                        if (array.Last().GroupDate != e.GroupDate)
                        {
                            groupId++;
                        }
                    }
                    e.Group.GroupId = groupId;
                    LogEvents.Add(e);
                }
            }
            await RaisePropertyChanged(() => LogEvents);
        }

        public Action<string> ActionDisplayError { get; set; }

        private string GetInvalidText(DateTime? filterDateStart, DateTime? filterTimeStart,
            DateTime? filterDateEnd, DateTime? filterTimeEnd)
        {
            // An incomplete range is not reported as invalid, which matches FilterFunction
            // ignoring the range until all four values are set.
            if (filterDateStart == null || filterTimeStart == null || 
                filterDateEnd == null || filterTimeEnd == null)
                return string.Empty;

            DateTime start = ((DateTime)filterDateStart).Date + ((DateTime)filterTimeStart).TimeOfDay,
                end = ((DateTime)filterDateEnd).Date + ((DateTime)filterTimeEnd).TimeOfDay;

            // Equal start and end are accepted; for example, the same day with start time 10:00
            // and end time 09:00 returns the InvalidDate message.
            if (start.CompareTo(end) <= 0)
                return string.Empty;

            return Resource.InvalidDate;
        }

        /// <summary>
        /// Recomputed on every read; the four date and time setters raise it whenever they change.
        /// </summary>
        public string InvalidText => GetInvalidText(FilterDateStart, FilterTimeStart, FilterDateEnd, FilterTimeEnd);
        public event Action CollectionChanged;
    }
}
