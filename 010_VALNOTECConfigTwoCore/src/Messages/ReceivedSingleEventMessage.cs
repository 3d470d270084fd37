/*
 * Messenger message that delivers a single LogEvent to subscribers. The event is fixed at
 * construction.
 */
using GaltaLio.Domain.Monitor;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ReceivedSingleEventMessage : MvxMessage
	{
		public LogEvent LogEvent { get; }

		public ReceivedSingleEventMessage(object sender, LogEvent logEvent) : base(sender)
		{
			LogEvent = logEvent;
		}
	}
}
