/*
 * Messenger message with no payload, named for stopped listening.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class StoppedListeningMessage : MvxMessage 
	{
		public StoppedListeningMessage(object sender) : base(sender) { }
	}
}
