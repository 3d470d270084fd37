/*
 * Supplies the EPX400A20CU variant of the EPX400 event factory. It reports its own device type and
 * takes the power group name and description from resource strings. It also replaces the
 * control-panel power events with a fixed pair of entries.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using System.Collections.Generic;

namespace GaltaLio.Services.EventsMonitoringService.Utils.Transmitter
{
    public class EPX400A20CUEventsFatory : EPX400EventsFactory
    {
        protected override string TransmitterPowerEventsGroup => Resource.TransmitterPowerWithoutBatteryEventsGroup;

        protected override string TransmitterPowerEventsGroupDescription => Resource.TransmitterPowerEventsGroupDescription;

        public override DeviceType Type => DeviceType.EPX400A20CU;

        protected override List<MonitoringEventModelBase> EventsControlPanelPower(ITransmitterDevice device)
        {
            // A new list is built on every call, so each caller gets its own list. The device
            // argument is never read.
            List<MonitoringEventModelBase> events = new List<MonitoringEventModelBase>();
            // Both entries use event number 0 and set IsSkipInitialStateEvent. They differ only in
            // name and in Failure versus FailureEnd type.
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
    }
}
