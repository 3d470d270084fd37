using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using NLog;

namespace GaltaLio.Domain.Device.Events
{
    /// <summary>
    /// Utilities for monitoring (sector) events and their processing. The names were taken for compatibility reasons and to keep the code less different.
    /// </summary>
    public static class EventUtils
    {
        /// <summary>
        /// Simplification of grouping events for log-file. Group ranges of events that increase by 1. 
        /// For example: 28-34.
        /// </summary>
        /// <param name="logger">Logger instance.</param>
        /// <param name="events">Monitoring (sector) events list.</param>
        public static void LogEvents(Logger logger, MonitoringEventBase[] events)
        {
            // Running position of the event in the array, starting at 1; it prefixes each logged
            // line.
            var cnt = 1;
            var lastEvent = MonitoringEventType.Unknown;
            // Starts at 255 so the first event can never look like a continuation of the previous
            // one.
            var lastEventNumberFrom = byte.MaxValue;
            var lastEventNumberFirst = 0;
            var lastEventStr = "";

            // Runs one step past the end so the last open run is still flushed to the log.
            for (var iEvent = 0; iEvent <= events.Length; iEvent++)
            {
                var isLast = true;
                MonitoringEventType currentEvent = MonitoringEventType.InputArm;
                byte currentEventNumber = 0;

                if (iEvent < events.Length)
                {
                    var deviceEvent = events[iEvent];
                    currentEvent = deviceEvent.EventType;
                    currentEventNumber = deviceEvent.EventNumber;
                    // A run continues only while the type stays the same and the number rises by
                    // exactly one; the first element always opens a new run.
                    isLast = (currentEventNumber - lastEventNumberFrom) != 1 || currentEvent != lastEvent || iEvent == 0;
                }

                if (isLast)
                {
                    // Span of the closing run, e.g. 28 to 34 gives 6, logged as "-34 (7 events)".
                    var iLast = lastEventNumberFrom - lastEventNumberFirst;
                    // Nothing is pending before the first element, so that pass only opens a run.
                    if (iEvent > 0)
                        logger.Debug(lastEventStr + (iLast > 1 ? $"-{lastEventNumberFrom} ({iLast + 1} {"events"})" : ""));

                    lastEvent = currentEvent;
                    lastEventNumberFirst = currentEventNumber;
                    lastEventStr = $"{cnt}: ({(int)currentEvent}) {currentEvent},{currentEventNumber}";
                }

                // Remembers the previous number so the next element can test for a step of one.
                lastEventNumberFrom = currentEventNumber;
                cnt++;
            }
        }
    }
}
