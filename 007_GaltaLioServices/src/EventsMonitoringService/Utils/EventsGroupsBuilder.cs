using System.Collections.Generic;
using System.Linq;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Utils;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    /// <summary>
    ///     Builds the Monitoring event's groups
    /// </summary>
    public class EventsGroupsBuilder
    {
        private readonly MonitoringEventGroupsModel _groups;

        /// <summary>
        ///     Default constructor
        /// </summary>
        public EventsGroupsBuilder()
        {
            _groups = new MonitoringEventGroupsModel();
        }

        /// <summary>
        ///     Adds a new group
        /// </summary>
        /// <param name="groupName">Group name</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddGroup(string groupName)
        {
            return AddGroup(groupName, string.Empty, string.Empty);
        }

        /// <summary>
        ///     Adds a new group
        /// </summary>
        /// <param name="groupName">Group name</param>
        /// <param name="description">Group description</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddGroup(string groupName, string description)
        {
            return AddGroup(groupName, description, string.Empty);
        }

        /// <summary>
        ///     Adds a new group
        /// </summary>
        /// <param name="groupName">Group name</param>
        /// <param name="description">Group description</param>
        /// <param name="descriptionStatus">The description for status</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddGroup(string groupName, string description, string descriptionStatus)
        {
            return AddGroup(groupName, description, descriptionStatus, string.Empty);
        }

        /// <summary>
        ///     Adds a new group
        /// </summary>
        /// <param name="groupName">Group name</param>
        /// <param name="description">Group description</param>
        /// <param name="descriptionStatus">The description for status</param>
        /// <param name="descriptionNotifications">The description for notifications</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddGroup(string groupName, string description, string descriptionStatus, string descriptionNotifications)
        {
            _groups.Add(new MonitoringEventGroupModel
            {
                Name = groupName,
                Description = description,
                DescriptionForStatus =  descriptionStatus,
                DescriptionForNotifications = descriptionNotifications,
                MonitoringEvents = new List<MonitoringEventModelBase>()
            });
            return this;
        }

        /// <summary>
        ///     Adds a list of new groups
        /// </summary>
        /// <param name="groups">The list of groups</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddGroups(ICollection<MonitoringEventGroupModel> groups)
        {
            // The supplied group instances are stored as they are, so changes the caller makes to
            // them later also show up in the built result.
            _groups.AddRange(groups);
            return this;
        }

        /// <summary>
        ///     Adds a new sub group
        /// Note: Attach it to the existing Monitoring event's group
        /// </summary>
        /// <param name="groupName">Sub group name</param>
        /// <param name="description">Sub group description</param>
        /// <param name="monitoringEvents">The events of the sub group</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddSubGroup(string groupName, string description, List<MonitoringEventModelBase> monitoringEvents)
        {
            // Enumerable.Last throws InvalidOperationException when no group exists yet, so
            // AddGroup or AddGroups must be called first. Subgroups always attach to the most
            // recently added group.
            var lastValueGroup = _groups.Last();

            // Only subgroup names pass through StripMarks; top-level group names are stored
            // exactly as given.
            var subgroup = new MonitoringEventGroupModel
            {
                Name = Functions.StripMarks(groupName, true),
                Description = description,
                MonitoringEvents = new List<MonitoringEventModelBase>()
            };
            // This assumes the last group's SubGroups collection is not null.
            lastValueGroup.SubGroups.Add(subgroup);

            (subgroup.MonitoringEvents as List<MonitoringEventModelBase>)?.AddRange(monitoringEvents);
            return this;
        }

        /// <summary>
        ///     Adds a new sub group without a description; its events come as events or subEvents,
        /// less those named in excludedEventsNames
        /// </summary>
        public EventsGroupsBuilder AddSubGroup(string groupName, List<MonitoringEventModelBase> events = null, List<MonitoringEventModelBase> subEvents = null, ICollection<string> excludedEventsNames = null)
        {
            var monitoringEvents = (events ?? subEvents ?? new List<MonitoringEventModelBase>())
                .Where(e => excludedEventsNames == null || !excludedEventsNames.Contains(e.Name))
                .ToList();
            return AddSubGroup(groupName, null, monitoringEvents);
        }

        /// <summary>
        ///     Adds a new group of events
        /// Note: Attach it to the existing Monitoring event's group
        /// </summary>
        /// <param name="events">The list of events</param>
        /// <returns>The modified instance</returns>
        public EventsGroupsBuilder AddEvents(List<MonitoringEventModelBase> events)
        {
            var lastGroup = _groups.Last();
            // Groups created by AddGroup always hold a List. A group supplied through AddGroups
            // whose MonitoringEvents is another collection type makes this null, so the events are
            // silently dropped. The null-conditional only guards against a null last element, not
            // an empty collection.
            var addEvents = lastGroup?.MonitoringEvents as List<MonitoringEventModelBase>;
            addEvents?.AddRange(events);
            return this;
        }

        /// <summary>
        ///     Builds the Monitoring event's groups
        /// </summary>
        /// <returns>The Monitoring event's groups</returns>
        public MonitoringEventGroupsModel Build()
        {
            // This returns the same instance the builder keeps mutating, so further Add calls
            // after Build also change the returned collection.
            return _groups;
        }
    }
}
