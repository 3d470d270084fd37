using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Monitoring.MonitoringEvent;

namespace GaltaLio.Domain.Device.Events
{
    /// <summary>
    /// Dictionary representing the user's selection of which events to take into account.
    /// </summary>
    public class DeviceEventsSelectionList : Dictionary<ushort, bool>
    {
        /// <summary>
        /// C'tor.
        /// </summary>
        public DeviceEventsSelectionList() : base()
        {
        }

        /// <summary>
        /// Get current selection for a certain event.
        /// </summary>
        /// <param name="deviceEvent">MonitoringEvent object.</param>
        /// <returns>Should this event be taken into account for configuration?</returns>
        public bool Selected(MonitoringEventBase deviceEvent)
        {
            // The event id is the dictionary key, so two events sharing an id share one selection.
            var eventId = deviceEvent.Id;

            // An event never set counts as not selected rather than throwing.
            if (!ContainsKey(eventId))
                return false;

            return this[eventId];
        }

        /// <summary>
        /// Set current selection for a certain event.
        /// </summary>
        /// <param name="deviceEvent">MonitoringEvent object.</param>
        /// <param name="selected">Should this event be taken into account for configuration?</param>
        public void SetEvent(MonitoringEventBase deviceEvent, bool selected)
        {
            var eventId = deviceEvent.Id;

            // Adding a new id or overwriting an existing one both go through here, so the
            // dictionary never throws on a duplicate key.
            if (ContainsKey(eventId))
                this[eventId] = selected;
            else
                Add(eventId, selected);
        }

        /// <summary>
        /// Are any events in this list selected? Events list must be of type List&lt;MonitoringEventBase&gt;. 
        /// </summary>
        /// <param name="deviceEventsListObject">Device events list, of type List&lt;MonitoringEventBase&gt;.</param>
        /// <returns>Are any events selected?</returns>
        public bool AnySelected(object deviceEventsListObject)
        {
            var selected = false;

            // Any other argument type, including null, falls through and yields false.
            if (deviceEventsListObject is List<MonitoringEventBase> deviceEventsList)
            {
                // Returns at the first selected event, so an empty list gives false.
                foreach (var deviceEvent in deviceEventsList)
                    if (Selected(deviceEvent))
                        return true;
            }

            return selected;
        }

        /// <summary>
        /// Total number of events in the list.
        /// </summary>
        public int EventsCount => this.Count;

        /// <summary>
        /// Number of events currently selected.
        /// </summary>
        public int SelectedEventsCount => this.Count(e => e.Value);

        /// <summary>
        /// Get the list sorted by event id.
        /// </summary>
        /// <returns></returns>
        public List<KeyValuePair<ushort, bool>> SortedList()
        {
            // Sorting works on a copy; the dictionary's own enumeration order is left as it is.
            var list = this.ToList();

            // Keys are ushort, so this sorts numerically: 2 comes before 10.
            list.Sort((pair1, pair2) => pair1.Key.CompareTo(pair2.Key));

            return list;
        }

        /// <summary>
        /// Convert to string.
        /// </summary>
        /// <returns>Resulting string.</returns>
        public override string ToString()
        {
            return base.ToString();
        }

        /// <summary>
        /// Convert a key-value pair into a string.
        /// </summary>
        /// <param name="pair">A KeyValuePair.</param>
        /// <returns>Resulting string.</returns>
        public static string ToString(KeyValuePair<ushort, bool> pair)
        {
            // Key and value are concatenated with nothing between them, e.g. id 12 selected gives
            // "/12True/".
            return "/" + pair.Key + pair.Value + "/";
        }
    }
}
