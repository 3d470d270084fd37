/*
 * Adapts the EPX400XC factory for LX400XC devices. It reuses the power-without-battery group with
 * its own description and returns the same Failure/FailureEnd power pair with number 0. It takes
 * the inherited monitoring-center communication events but drops some of them by type and number.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using System.Collections.Generic;

namespace GaltaLio.Services.EventsMonitoringService.Utils.Transmitter
{
    public class Lx400XCEventsFactory : EPX400XCEventsFatory
    {
        public override DeviceType Type => DeviceType.LX400XC;

        protected override string TransmitterPowerEventsGroup => Resource.TransmitterPowerWithoutBatteryEventsGroup;


        protected override string TransmitterPowerEventsGroupDescription => Resource.Wx2nbTransmitterPowerEventsGroupDescription;

        protected override List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            events.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_BEGIN__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.Failure, 0),
                IsSkipInitialStateEvent = true
            });
            events.Add(new TransmitterMonitoringEventModel
            {
                Name = Resource.MonitorEventEvent_FAILURE_END__FailItems__POWER,
                DeviceEvent = new MonitoringEventBase(MonitoringEventType.FailureEnd, 0),
                IsSkipInitialStateEvent = true
            });
            return events;
        }

        protected override List<MonitoringEventModelBase> EventsCommunicationWithMonitoringCenter(ITransmitterDevice device)
        {
            // RemoveAll edits the list the base returned in place and keeps the remaining entries
            // in their order.
            List<MonitoringEventModelBase> events = base.EventsCommunicationWithMonitoringCenter(device);
            events.RemoveAll(e =>
            {
                // An entry is removed when it is a BearerLost or BearerRestore with number 6, or a
                // Notification with number 26. For example, BearerLost 6 goes, while BearerLost 5
                // or Notification 6 stays.
                bool condition = ((e.DeviceEvent.EventType == MonitoringEventType.BearerLost || e.DeviceEvent.EventType == MonitoringEventType.BearerRestore) && e.DeviceEvent.EventNumber == 6)
                || (e.DeviceEvent.EventType == MonitoringEventType.Notification && e.DeviceEvent.EventNumber == 26);
                return condition;
            });
            return events;
        }
    }
}
