/*
 * Messenger message with no payload, named for starting to listen.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class StartListeningMessage : MvxMessage 
	{
		public StartListeningMessage(object sender) : base(sender) { }
	}
}
