/*
 * Produces the grouped monitoring events for a device, and exposes the single DeviceType the
 * factory serves.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Models;

namespace GaltaLio.Services.EventsMonitoringService.Utils
{
    public interface IEventsFactory
    {
        DeviceType Type { get; }
        MonitoringEventGroupsModel GetEvents(IDevice device);
    }
}
