/*
 * Messenger message carrying one piece of colored text and an auto-scroll flag. Both values are
 * read-only once the message is constructed.
 */
using GaltaLio.Models;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class AppendTextMessage : MvxMessage
	{
		public ColoredText ColoredText { get; }
		public bool IsAutoScrolling { get; }

		public AppendTextMessage(object sender, ColoredText coloredText, bool isAutoScrolling) : base(sender)
		{
			ColoredText = coloredText;
			IsAutoScrolling = isAutoScrolling;
		}
	}
}
