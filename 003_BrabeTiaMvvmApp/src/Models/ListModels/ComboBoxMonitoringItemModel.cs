/*
 * A combo box row that also carries the monitoring event model it stands for.
 */
using GaltaLio.Models.MonitoringEvent;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class ComboBoxMonitoringItemModel : ComboBoxListItemModel
    {
        public MonitoringEventModelBase MonitoringEvent { get; set; }
    }
}
