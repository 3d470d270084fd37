/*
 * Selection state of one event group, identified by number and name.
 */
namespace GaltaLio.Domain.Sms
{
	public class EventGroupNotification
	{
		public bool IsSelected { get; set; }

		public int GroupNumber { get; set; }

		public string GroupName { get; set; }
	}
}
