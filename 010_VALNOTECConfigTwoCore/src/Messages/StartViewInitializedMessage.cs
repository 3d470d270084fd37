/*
 * Messenger message with no payload, named for start view initialisation.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class StartViewInitializedMessage : MvxMessage
	{
		public StartViewInitializedMessage(object sender) : base(sender) { }
	}
}
