/*
 * Messenger message carrying an access code length from before and after a change.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class AccessCodeLengthChangedMessage : MvxMessage
	{
		public int OldLength { get; set; }
		public int NewLength { get; set; }

		public AccessCodeLengthChangedMessage(object sender) : base(sender) { }
	}
}
