/*
 * A named group of monitoring events with nested subgroups and three description texts. The status
 * and notification descriptions fall back along a chain that ends at Description. ToString renders
 * the group as a text outline. GetDeviceEvents extracts the device events of the members flagged
 * for SMS notification.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;

    using GaltaLio.Domain.Monitoring.MonitoringEvent;
    using GaltaLio.Models.MonitoringEvent;

    public class MonitoringEventGroupModel
    {
        private string _descriptionForNotifications;

        private string _descriptionForStatus;

        public byte Id { get; set; }

        public string Name { get; set; }

        public string Description { get; set; }

        /// <summary>
        /// Use if needed Description as different message for different logic - for status.
        /// </summary>
        public string DescriptionForStatus
        {
            get
            {
                // A null or empty stored value falls back to Description.
                return !string.IsNullOrEmpty(_descriptionForStatus) ? _descriptionForStatus : Description;
            }

            set
            {
                _descriptionForStatus = value;
            }
        }

        /// <summary>
        /// Use if needed Description as different message for different logic - for notifications.
        /// </summary>
        public string DescriptionForNotifications
        {
            get
            {
                // Falls back to DescriptionForStatus, which may fall back in turn; when only
                // Description is set to "Door", both getters return "Door".
                return !string.IsNullOrEmpty(_descriptionForNotifications) ? _descriptionForNotifications : DescriptionForStatus;
            }

            set
            {
                _descriptionForNotifications = value;
            }
        }

        public ICollection<MonitoringEventModelBase> MonitoringEvents { get; set; }

        public MonitoringEventGroupsModel SubGroups { get; set; }

        public override string ToString()
        {
            var builder = new StringBuilder();

            // The description is added in parentheses only when it is not empty. For example,
            // "Alarms" with "Zone" gives "* Alarms (Zone)" and a newline, followed by the text of
            // each event.
            var descr = string.IsNullOrEmpty(Description) ? "" : " (" + Description + ")";
            builder.Append("* " + Name + descr + System.Environment.NewLine);

            foreach (var eventModel in MonitoringEvents)
            {
                builder.Append(eventModel);
            }

            return builder.ToString();
        }

        /// <summary>
        /// Starts with empty collections, so ToString and GetDeviceEvents work on a new group.
        /// </summary>
        public MonitoringEventGroupModel()
        {            
            SubGroups = new MonitoringEventGroupsModel();
            MonitoringEvents = new List<MonitoringEventModelBase>();
        }

        /// <summary>
        /// Get only SMS notification events
        /// </summary>
        public List<MonitoringEventBase> GetDeviceEvents()
        {
            return MonitoringEvents.Where(e => e.IsSmsNotificationEvent).Select(e => e.DeviceEvent).ToList();
        }
    }
}
