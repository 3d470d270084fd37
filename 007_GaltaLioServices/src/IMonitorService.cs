/*
 * Listens for device events and keeps a log of them. StartListening takes callbacks for each
 * monitor event, for each log entry and for data arrival. Logged events can then be counted, paged
 * by index and count, filtered by a predicate, or cleared. FeedRawData pushes bytes in, and
 * ForceConsumeEvents processes events asynchronously through the same kind of callbacks.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using System;

namespace GaltaLio.Services
{
    public interface IMonitorService
    {
        void StartListening(
            Action<MonitorEventBase> onEventAction, 
            Action<LogEvent> onLogAction,
            Action onGetData,
            bool onlyOnePortRead = false);

        void StopListening();

        int GetLogEventsCount();

        IEnumerable<LogEvent> GetAllMonitorEvents();

        IEnumerable<LogEvent> GetLogEvents(int index, int count);

        IEnumerable<LogEvent> GetLogEvents(Func<LogEvent, bool> filterFunction);

        IEnumerable<LogEvent> GetLogEvents(Func<LogEvent, bool> filterFunction, int index, int count);

        void ClearLogEvents();

        /// <summary>
        /// The filteringChanged callback is passed in together with the request for filter types.
        /// </summary>
        ICollection<MonitorFilteringEventType> GetMonitorFilteringEventTypes(Action filteringChanged);

        string DecryptionCode { get; set; }

        void FeedRawData(byte[] rawData);
        Task ForceConsumeEvents(Action<MonitorEventBase> onEventAction, Action<LogEvent> onLogAction, bool initDevice);
    }
}
