/*
 * Messenger message with no payload, named for a change to the left menu items.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class LeftMenuItemsChangedMessage : MvxMessage
	{
		public LeftMenuItemsChangedMessage(object sender) : base(sender)
		{
		}
	}
}
