/*
 * Builds a device's monitoring event groups and derives from them the group names and the default
 * custom messages, with optional automatic numbering.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Models;

namespace GaltaLio.Services
{
    public interface IEventMonitoringService
    {
        MonitoringEventGroupsModel GetEvents(IDevice device);
        ICollection<string> GetEventGroupNames(ICollection<MonitoringEventGroupModel> monitoringEventGroupModels);
        ICollection<string> GetDefaultCustomMessages(MonitoringEventGroupsModel monitoringEventGroups, bool useAutoNumbering);
    }
}
