/*
 * Supplies the event catalogue for LX30B transmitters by reusing LX20BEventsFactory and overriding
 * only what differs. The group name and description properties swap in resource texts for a single
 * SIM card and for power without a battery. The device type returns LX30B. The two list methods
 * replace the control-panel state and power events with smaller sets. The base class, which is not
 * shown here, decides when these overrides are read.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using System;
using System.Collections.Generic;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    public class LX30BEventsFactory : LX20BEventsFactory
    {
        protected override string TransmitterStatesEventsGroupDescription
        {
            get
            {
                // The states group description refers to one SIM card, unlike the text the LX20B
                // base may use.
                return Resource.TransmitterStatesWithOneSimCardGroupDescription;
            }
        }

        /// <summary>
        /// The power group is named for a device without a battery, so no battery events are listed
        /// below.
        /// </summary>
        protected override string TransmitterPowerEventsGroupName
        {
            get { return Resource.TransmitterPowerWithoutBatteryEventsGroup; }
        }

        protected override string TransmitterPowerEventsGroupDescription
        {
            get
            {
                return Resource.TransmitterPowerEventsGroupDescription;
            }
        }

        public override GaltaLio.Domain.Device.DeviceType Type
        {
            get { return GaltaLio.Domain.Device.DeviceType.LX30B; }
        }

        /// <summary>
        /// Each call builds a new list, so callers may change it without affecting later calls. The
        /// list holds three entries, and none is marked as a status, skip-initial or SMS event.
        /// </summary>
        protected override List<MonitoringEventModelBase> EventsControlPanelState(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> states = new List<MonitoringEventModelBase>();

            //Сервис
            states.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_BEGIN,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceBegin, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false

            });
            // This entry pairs with the service-begin entry through the shared code 9; only the
            // event type tells the two apart.
            states.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_SERVICE_END,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.ServiceEnd, 9),
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });

            //Уведомления
            states.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_NOTIFICATION__Notifications__MODEM_RESET,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Notification, 3),
                MonitoringGroupType = MonitoringGroupType.Information,
                IsStatusEvent = false,
                IsSkipInitialStateEvent = false,
                IsSmsNotificationEvent = false
            });
            return states;
        }

        protected override List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> powerEvents = new List<MonitoringEventModelBase>();

            // Main-power failure begin and end share the byte value of
            // ControlPanelPowerFailureKind.MainPower. Both set IsSkipInitialStateEvent, and the
            // other flags keep their defaults.
            powerEvents.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, (byte)ControlPanelPowerFailureKind.MainPower),
                IsSkipInitialStateEvent = true
            });
            powerEvents.Add(new TransmitterMonitoringEventModel()
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, (byte)ControlPanelPowerFailureKind.MainPower),
                IsSkipInitialStateEvent = true
            });

            return powerEvents;
        }
    }
}
