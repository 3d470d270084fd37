/*
 * Messenger message with no payload, named for updating the current context.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class UpdateCurrenctContextMessage : MvxMessage
	{
		public UpdateCurrenctContextMessage(object sender) : base(sender)
		{
		}
	}
}
