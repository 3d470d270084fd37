/*
 * Messenger message with no payload, named for showing the connection channels dialog.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ShowConnectionChannelsDialogMessage : MvxMessage
	{
		public ShowConnectionChannelsDialogMessage(object sender) : base(sender) { }
	}
}
