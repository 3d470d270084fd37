/*
 * Translates monitoring event settings between nested group models and flat device event lists,
 * for CPX devices and for transmitters. The Get…Groups methods index a device's events by a ushort
 * id built from event type and number. They then walk the group tree depth first and copy channel
 * and notification settings onto the matching models in place. The reverse methods walk the same
 * tree and create one record per distinct id with everything switched off. They then overwrite
 * fields from each matching model, so the model visited last decides. Each device kind has its own
 * overloads of the private helpers, chosen by the dictionary's value type.
 */
using System.Linq;
using GaltaLio.Models;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.DataContext;
using GaltaLio.Models.MonitoringEvent;
using System.Collections.Generic;

namespace GaltaLio.Factories
{
    public static class EventsFactory
    {
        /// <summary>
        /// Fills CPX settings into the given group tree and returns that same instance, not a copy.
        /// A model whose DeviceEvent.Id has no entry in the device events keeps its current values.
        /// </summary>
        public static MonitoringEventGroupsModel GetCpxMonitoringEventGroups(MonitoringEventGroupsModel monitoringEventGroups, CpxMonitoringEvents monitoringEvents)
        {
            var eventsByTypeAndNumber = new Dictionary<ushort, CpxMonitoringEvent>();
            foreach (var monitoringEvent in monitoringEvents.Events)
            {
                // If two device events share an id, the first one in device order is kept and
                // later ones are ignored. Matching only works when GetId gives the same value that
                // DeviceEvent.Id holds for that event.
                var key = MonitoringEventBase.GetId(monitoringEvent.EventType, monitoringEvent.Number);
                if (!eventsByTypeAndNumber.ContainsKey(key))
                    eventsByTypeAndNumber[key] = monitoringEvent;
            }

            GetMonitoringEventGroup(monitoringEventGroups, eventsByTypeAndNumber);

            return monitoringEventGroups;
        }

        /// <summary>
        /// Same flow as the CPX fill, but for transmitter records, whose field names differ from
        /// the model's.
        /// </summary>
        public static MonitoringEventGroupsModel GetTransmitterMonitoringEventGroups(MonitoringEventGroupsModel monitoringEventGroups, TransmitterMonitoringEvents monitoringEvents)
        {
            var eventsByTypeAndNumber = new Dictionary<ushort, Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterMonitoringEvent>();
            foreach (var monitoringEvent in monitoringEvents.Events)
            {
                var key = MonitoringEventBase.GetId(monitoringEvent.EventType, monitoringEvent.Number);
                if (!eventsByTypeAndNumber.ContainsKey(key))
                    eventsByTypeAndNumber[key] = monitoringEvent;
            }

            GetMonitoringEventGroup(monitoringEventGroups, eventsByTypeAndNumber);

            return monitoringEventGroups;
        }

        /// <summary>
        /// Builds a fresh CPX event list from the group tree; an empty tree gives no events and
        /// EventCount 0.
        /// </summary>
        public static CpxMonitoringEvents GetCpxMonitoringEvents(ICollection<MonitoringEventGroupModel> monitoringEventGroups)
        {
            var eventsByTypeAndNumber = new Dictionary<ushort, CpxMonitoringEvent>();
            var monitoringEvents = new CpxMonitoringEvents();

            AddGroup(monitoringEventGroups, ref eventsByTypeAndNumber);

            monitoringEvents.Events = eventsByTypeAndNumber.Values.ToList();
            // EventCount mirrors the list size, so it is set only after the list has been built.
            monitoringEvents.EventCount = (ushort) monitoringEvents.Events.Count;

            return monitoringEvents;
        }

        /// <summary>
        /// Copies the device's phone numbers and messages item by item into the new container's own
        /// collections, then flattens the device's event groups into one record per id.
        /// </summary>
        public static TransmitterMonitoringEvents GetTransmitterMonitoringEvents(ITransmitterObservableDevice device)
        {
            var monitoringEvents = new TransmitterMonitoringEvents();

            foreach (var phoneNumber in device.PhoneNumbers)
            {
                monitoringEvents.PhoneNumbers.Add(phoneNumber);
            }

            foreach (var message in device.Messages)
            {
                monitoringEvents.Messages.Add(message);
            }

            var eventsByTypeAndNumber = new Dictionary<ushort, Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterMonitoringEvent>();
            AddGroup(device.MonitoringEventGroups, ref eventsByTypeAndNumber);

            monitoringEvents.Events = eventsByTypeAndNumber.Values.ToList();

            return monitoringEvents;
        }

        private static void GetMonitoringEventGroup(MonitoringEventGroupsModel monitoringEventGroups, Dictionary<ushort, CpxMonitoringEvent> eventsByTypeAndNumber)
        {
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                // Subgroups are handled before this group's own events; since this direction only
                // reads records, that order does not change the result.
                GetMonitoringEventGroup(monitoringEventGroup.SubGroups, eventsByTypeAndNumber);

                foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
                {
                    var key = monitoringEvent.DeviceEvent.Id;
                    // The id is checked before the type, and models of another type with a known
                    // id are skipped.
                    if (eventsByTypeAndNumber.ContainsKey(key) && monitoringEvent is CpxMonitoringEventModel cpxMonitoring)
                    {
                        var eventRecord = eventsByTypeAndNumber[key];

                        cpxMonitoring.IsEthernet = eventRecord.IsEthernet;
                        cpxMonitoring.IsGprs = eventRecord.IsGprs;
                        cpxMonitoring.IsWifi = eventRecord.IsWifi;
                        cpxMonitoring.IsSms = eventRecord.IsSms;
                        cpxMonitoring.SmsNumber = eventRecord.SmsNumber;
                        cpxMonitoring.SmsTextIndex = eventRecord.SmsTextIndex;
                        cpxMonitoring.IsUserSms = eventRecord.IsUserSms;
                    }
                }
            }
        }

        private static void GetMonitoringEventGroup(MonitoringEventGroupsModel monitoringEventGroups, Dictionary<ushort, Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterMonitoringEvent> eventsByTypeAndNumber)
        {
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                GetMonitoringEventGroup(monitoringEventGroup.SubGroups, eventsByTypeAndNumber);

                foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
                {
                    var key = monitoringEvent.DeviceEvent.Id;
                    if (eventsByTypeAndNumber.ContainsKey(key) && monitoringEvent is TransmitterMonitoringEventModel transmitterMonitoring)
                    {
                        var eventRecord = eventsByTypeAndNumber[key];

                        // The model's IsGprs receives the record's cellular flag; this mapping
                        // mirrors the one AddGroup uses in the other direction.
                        transmitterMonitoring.IsEthernet = eventRecord.IsEthernetMonitoring;
                        transmitterMonitoring.IsGprs = eventRecord.IsCellularNetworkMonitoring;
                        transmitterMonitoring.IsSms = eventRecord.IsSmsMonitoring;
                        transmitterMonitoring.IsSkipInitialState = eventRecord.IsSkipInitialStateInMonitoring;
                        transmitterMonitoring.StatusMessageIndex = eventRecord.StatusMessageIndex;
                        transmitterMonitoring.SiaDc09DescriptionOnEvent = eventRecord.SiaDc09DescriptionOnEvent;
                    }
                }
            }
        }

        /// <summary>
        /// Depth-first collector for CPX records; only models flagged as a monitoring or an SMS
        /// notification event contribute.
        /// </summary>
        private static void AddGroup(ICollection<MonitoringEventGroupModel> monitoringEventGroups, ref Dictionary<ushort, CpxMonitoringEvent> cpxEvents)
        {
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                AddGroup(monitoringEventGroup.SubGroups, ref cpxEvents);

                foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
                {
                    if (monitoringEvent is CpxMonitoringEventModel cpxMonitoring && monitoringEvent.IsDeviceEvent)
                    {
                        var @event = monitoringEvent.DeviceEvent;
                        var key = @event.Id;
                        // A new record starts with all channels and SMS fields off, so a flag
                        // group that no model sets stays off. Example: an id seen only as an SMS
                        // notification keeps IsGprs, IsWifi, IsEthernet and IsSms false.
                        if (!cpxEvents.ContainsKey(key))
                            cpxEvents.Add(@event.Id, new CpxMonitoringEvent
                            {
                                EventType = @event.EventType,
                                Number = @event.EventNumber,
                                IsGprs = false,
                                IsWifi = false,
                                IsEthernet = false,
                                IsSms = false,
                                SmsNumber = 0,
                                SmsTextIndex = 0,
                                IsUserSms = false
                            });

                        // Channel flags and SMS fields are overwritten independently. If an id
                        // appears in a subgroup and again in its parent, the parent is visited
                        // later and wins for each flag group it sets.
                        if (monitoringEvent.IsMonitoringEvent)
                        {
                            cpxEvents[key].IsGprs = cpxMonitoring.IsGprs;
                            cpxEvents[key].IsWifi = cpxMonitoring.IsWifi;
                            cpxEvents[key].IsEthernet = cpxMonitoring.IsEthernet;
                            cpxEvents[key].IsSms = cpxMonitoring.IsSms;
                        }

                        if (monitoringEvent.IsSmsNotificationEvent)
                        {
                            cpxEvents[key].SmsNumber = cpxMonitoring.SmsNumber;
                            cpxEvents[key].SmsTextIndex = cpxMonitoring.SmsTextIndex;
                            cpxEvents[key].IsUserSms = cpxMonitoring.IsUserSms;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Unlike the CPX collector, this one does not test IsDeviceEvent, so every transmitter
        /// model adds or updates a record.
        /// </summary>
        private static void AddGroup(ICollection<MonitoringEventGroupModel> monitoringEventGroups, ref Dictionary<ushort, Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterMonitoringEvent> transmitterEvents)
        {
            foreach (var monitoringEventGroup in monitoringEventGroups)
            {
                AddGroup(monitoringEventGroup.SubGroups, ref transmitterEvents);

                foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
                {
                    if (monitoringEvent is TransmitterMonitoringEventModel transmitterMonitoring)
                    {
                        var @event = monitoringEvent.DeviceEvent;
                        var key = @event.Id;
                        if (!transmitterEvents.ContainsKey(key))
                            transmitterEvents.Add(@event.Id, new Domain.Monitoring.MonitoringEvent.Transmitter.TransmitterMonitoringEvent
                            {
                                EventType = @event.EventType,
                                Number = @event.EventNumber,
                                IsCellularNetworkMonitoring = false,
                                IsEthernetMonitoring = false,
                                IsSmsMonitoring = false,
                            });

                        if (monitoringEvent.IsMonitoringEvent)
                        {
                            transmitterEvents[key].IsCellularNetworkMonitoring = transmitterMonitoring.IsGprs;
                            transmitterEvents[key].IsEthernetMonitoring = transmitterMonitoring.IsEthernet;
                            transmitterEvents[key].IsSmsMonitoring = transmitterMonitoring.IsSms;
                        }

                        // The skip-initial-state flag is written only for models marked as
                        // supporting it; otherwise the record keeps its created or earlier value.
                        if (transmitterMonitoring.IsSkipInitialStateEvent)
                        {
                            transmitterEvents[key].IsSkipInitialStateInMonitoring = transmitterMonitoring.IsSkipInitialState;
                        }

                        // These three fields are overwritten on every visit, so the last model
                        // visited for an id decides them. SmsNotifications ends up referring to
                        // that model's list object.
                        transmitterEvents[key].SmsNotifications = transmitterMonitoring.SmsNotifications;
                        transmitterEvents[key].StatusMessageIndex = transmitterMonitoring.StatusMessageIndex;
                        transmitterEvents[key].SiaDc09DescriptionOnEvent = transmitterMonitoring.SiaDc09DescriptionOnEvent;
                    }
                }
            }
        }
    }
}
