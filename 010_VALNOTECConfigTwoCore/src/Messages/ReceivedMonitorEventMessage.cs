/*
 * Messenger message that delivers one MonitorEventBase instance to subscribers. The event is fixed
 * at construction.
 */
using GaltaLio.Domain.Monitor.MonitorEvents;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ReceivedMonitorEventMessage : MvxMessage
	{
		public MonitorEventBase MonitorEvent { get; }

		public ReceivedMonitorEventMessage(object sender, MonitorEventBase monitorEvent) : base(sender)
		{
			MonitorEvent = monitorEvent;
		}
	}
}
