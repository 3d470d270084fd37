/*
 * Picks the event-group tree for a device by matching its type against a fixed list of factories,
 * then numbers the top-level groups by position. It then copies each group's number down to every
 * CpxMonitoringEventModel beneath it as its SMS text index. The numbering must run before that SMS
 * pass, because the pass reads the group Id. Separately, the service flattens group trees into
 * plain name lists, either as group names or as default custom message texts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Services.EventsMonitoringService.Utils;
using GaltaLio.Services.EventsMonitoringService.Utils.Transmitter;

namespace GaltaLio.Services
{
    public class EventMonitoringService : IEventMonitoringService
    {
        /// <summary>
        /// Shared by all instances and searched in order; if two factories reported the same Type,
        /// only the earlier one would ever be used.
        /// </summary>
        private static readonly ICollection<IEventsFactory> AllFactories = new List<IEventsFactory>
        {
            new LX2NBEventsFactory(),
            new LX20BEventsFactory(),
            new LX2MEventsFactory(),
            new LX30BEventsFactory(),
            new LX3NBEventsFactory(),
            new EPX400EventsFactory(),
            new EPX400XCEventsFatory(),
            new EPX400A20CUEventsFatory(),
            new PX200NBEventsFactory(),
            new WX2NBEventsFactory(),
            new Lx400XCEventsFactory(),
            new CPX200NBEventsFactory(),
            new CPX230NWBEventsFactory(),
            new CPX300WEventsFactory()
        };

        public MonitoringEventGroupsModel GetEvents(IDevice device)
        {
            MonitoringEventGroupsModel monitoringEventGroups = null;

            // The first factory whose Type equals the device type supplies the groups; a null from
            // that factory is treated the same as no match.
            foreach (var factory in AllFactories)
            {
                if (factory.Type == device.Type)
                {
                    monitoringEventGroups = factory.GetEvents(device);
                    break;
                }
            }

            if (monitoringEventGroups == null)
            {
                throw new NotSupportedException("EventMonitoringService: Unknown device type");
            }

            // Ids follow enumeration order, so the first group gets 0, the second 1, and so on.
            for (byte i = 0; i < monitoringEventGroups.Count; i++)
            {
                monitoringEventGroups.ElementAt(i).Id = i;
            }

            // Must follow the Id assignment above, because each group's Id becomes the SMS index
            // of its events.
            UpdateSmsMessageNumbers(monitoringEventGroups);

            return monitoringEventGroups;
        }

        public ICollection<string> GetEventGroupNames(ICollection<MonitoringEventGroupModel> monitoringEventGroupModels)
        {
            List<string> names = new List<string>();
            foreach (var monitoringEventGroupModel in monitoringEventGroupModels)
            {
                names.Add(monitoringEventGroupModel.Name);
            }

            return names;
        }

        public ICollection<string> GetDefaultCustomMessages(MonitoringEventGroupsModel monitoringEventGroups, bool useAutoNumbering)
        {
            List<string> names = new List<string>();
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                var customMessages = GetSubGroupsAndEvents(monitoringEventGroup, useAutoNumbering);
                names.AddRange(customMessages);
            }
            return names;
        }

        /// <summary>
        /// Collects names depth-first, listing subgroup entries before the group's own events. With
        /// auto numbering, a subgroup adds only its own Name and is not entered, and only Zone or
        /// Output events add their NameGrouped. Without it, every subgroup is expanded recursively
        /// and every event is listed.
        /// </summary>
        private ICollection<string> GetSubGroupsAndEvents(MonitoringEventGroupModel monitoringEventGroup, bool useAutoNumbers)
        {
            List<string> names = new List<string>();
            foreach (var monitoringSubGroup in monitoringEventGroup.SubGroups)
            {
                if (useAutoNumbers)
                {
                    names.Add(monitoringSubGroup.Name);
                }
                else
                {
                    names.AddRange(GetSubGroupsAndEvents(monitoringSubGroup, useAutoNumbers));
                }
            }

            foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
            {
                if (useAutoNumbers)
                {
                    if (monitoringEvent.MonitoringGroupType == MonitoringGroupType.Zone ||
                        monitoringEvent.MonitoringGroupType == MonitoringGroupType.Output)
                    {
                        names.Add(monitoringEvent.NameGrouped);
                    }
                }
                else
                {
                    // The {1} placeholder is filled with the event's virtual number, so "Zone {1}
                    // alarm" with VirtualNumber 5 becomes "Zone 5 alarm"; names without the
                    // placeholder pass through unchanged.
                    var name = monitoringEvent.Name.Replace("{1}", $"{monitoringEvent.VirtualNumber}");
                    names.Add(name);
                }
            }

            return names;
        }

        private void UpdateSmsMessageNumbers(ICollection<MonitoringEventGroupModel> monitoringEventGroups)
        {
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                RecursiveUpdateSmsMessageNumbers(monitoringEventGroup, monitoringEventGroup.Id);
            }
        }

        /// <summary>
        /// Passes the same top-level id down through all nesting levels, so every
        /// CpxMonitoringEventModel in a tree shares its root group's index; other event types are
        /// left untouched.
        /// </summary>
        private void RecursiveUpdateSmsMessageNumbers(MonitoringEventGroupModel monitoringEventGroup, byte id)
        {
            foreach (var monitoringSubGroup in monitoringEventGroup.SubGroups)
            {
                RecursiveUpdateSmsMessageNumbers(monitoringSubGroup, id);
            }

            foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
            {
                if (monitoringEvent is CpxMonitoringEventModel e)
                {
                    e.SmsTextIndex = id;
                }
            }
        }
    }
}
