using GaltaLio.Models.MonitoringEvent;

namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Model for displaying of monitoring event.
    /// </summary>
    public class SetMonitoringEventModel
    {
        /// <summary>
        /// Wraps an event model with a selection flag for list display.
        /// </summary>
        public MonitoringEventModelBase MonitoringEventModel { get; set; }
        public bool IsSelected { get; set; }
    }
}
