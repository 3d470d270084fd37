/*
 * Supplies the fixed catalogue of monitoring events for the LX3NB transmitter by extending the
 * LX30B events factory. It overrides the device type, the phone line group description and two
 * event lists: the communication-with-monitoring-center events and the phone line events.
 * Everything not overridden here keeps its LX30B behaviour. Each list is built new on every call
 * by pairing a Resource name string with a MonitoringEventBase made of an event type and a numeric
 * code. Nothing is shared between calls, and entries stay in the order they are added.
 */
namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    using System.Collections.Generic;

    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Monitoring.MonitoringEvent;
    using GaltaLio.Domain.MonitoringEvent;
    using GaltaLio.Models.MonitoringEvent;
    using GaltaLio.Resources;

    /// <summary>
    /// Inherits every member of the LX30B factory and overrides only the four members below, so any
    /// other event group keeps its LX30B contents.
    /// </summary>
    public class LX3NBEventsFactory : LX30BEventsFactory
    {

        /// <summary>
        /// Reports LX3NB as the device type this factory describes, in place of the base class's
        /// value.
        /// </summary>
        public override DeviceType Type => DeviceType.LX3NB;

        /// <summary>
        /// Gives the phone line group the description for a line without PSTN, taken from the
        /// localized Resource strings rather than fixed text.
        /// </summary>
        protected override string PhoneLineEventsGroupDescription =>
            Resource.PhoneLineWithoutPstnEventsGroupDescription;

        /// <summary>
        /// Builds the communication events in four groups: notifications, a jamming state pair, an
        /// SMS limit lock pair and lost/restore pairs for each bearer. It does not call the base
        /// implementation, so only the entries added here make up this group for LX3NB.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            // A new list on each call, so a caller that adds or removes entries changes only its
            // own copy.
            var result = new List<MonitoringEventModelBase>();

            //Notifications
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__TIME_UPDATE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            // Notification codes are not added in ascending order (1, 15, 4, 16, 17, 6, 7).
            // Entries are told apart by their type and code together, not by their position in the
            // list.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 15),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__CONFIGURATION_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 4),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_UPGRADE_START,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 16),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__FIRMWARE_CHANGED,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 17),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            // The two watchdog entries take their names from state resources but are registered
            // with the Notification type, codes 6 and 7, alongside the other notifications.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GSM_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 6),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventState__StateGeneral__GPRS_WATCHDOG,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });

            //States
            result.Add(new TransmitterMonitoringEventModel
            {
                Name =  Resource.MonitorEventEvent_STATE_BEGIN__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateBegin, 8),
                IsStatusEvent = false,
            });
            // Jamming begin and end share code 8 and differ only in StateBegin versus StateEnd.
            // Like the begin entry, this one sets IsStatusEvent but not IsSmsNotificationEvent,
            // which keeps the model's default.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_STATE_END__States__JAMMING,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.StateEnd, 8),
                IsStatusEvent = false,
            });

            //Lock
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FACILITY_LOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityLock, 0),
            });
            // Lock and unlock for the SMS limit both use code 0. Unlike the surrounding entries,
            // they set neither IsStatusEvent nor IsSmsNotificationEvent, so both keep whatever
            // defaults TransmitterMonitoringEventModel gives them.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FACILITY_UNLOCK__Locks__SMSLIMIT,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FacilityUnlock, 0),
            });

            //Bearer
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 0),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            // Bearer events come in lost/restore pairs that share one code per bearer: 0 for the
            // cellular network, then 1 for GPRS, 2 for server, 3 for SMS, 7 for 2G, 8 for 3G and 9
            // for 4G.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__CELLULAR_NETWORK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 0),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });

            // Each restore entry directly follows its lost entry, so the bearer section reads as
            // pairs in rising code order.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__GPRS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 1),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 2),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SERVER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 2),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 3),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__SMS,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 3),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            // Codes 4 to 6 do not appear among the bearer entries; the list jumps from 3 straight
            // to 7.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__2G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 7),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 8),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__3G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 8),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_LOST__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerLost, 9),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_BEARER_RESTORE__Bearers__4G,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.BearerRestore, 9),
                IsStatusEvent = false,
                IsSmsNotificationEvent = false,
            });

            // The returned list holds 7 notifications, 2 state entries, 2 lock entries and 14
            // bearer entries, 25 in total.
            return result;
        }

        /// <summary>
        /// Does not call the base implementation, so no LX30B phone line events appear for this
        /// device. The group holds only the four off-hook timer entries built here, which fits the
        /// without-PSTN description set above.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsPhoneLine(ITransmitterDevice transmitterDevice)
        {
            // A new list on each call, the same as for the communication events.
            var result = new List<MonitoringEventModelBase>();

            //Timers
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 1),
            });
            // Timeout and update for the same timer share a code: 1 for off-hook here, 2 for
            // off-hook idle below. They differ only in TimerTimeout versus TimerUpdate.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 1),
            });
            // None of the timer entries set IsStatusEvent or IsSmsNotificationEvent, so all four
            // keep the model's defaults for both flags.
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_TIMEOUT__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerTimeout, 2),
            });
            result.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_TIMER_UPDATE__TimerItems__OFFHOOK_IDLE,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.TimerUpdate, 2),
            });

            // Returns exactly four entries: timeout then update for code 1, then timeout then
            // update for code 2.
            return result;
        }
    }
}
