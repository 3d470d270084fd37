/*
 * A plain list of monitoring event groups, used as a group's subgroups.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;

    public class MonitoringEventGroupsModel : List<MonitoringEventGroupModel>
    {
    }
}
