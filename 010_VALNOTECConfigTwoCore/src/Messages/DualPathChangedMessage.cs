/*
 * Messenger message carrying a dual-path selection flag.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class DualPathChangedMessage : MvxMessage
	{
		public bool IsDualPathSelected { get; set; }
		/// <summary>
		/// Starts as true, so a sender has to set it to false explicitly.
		/// </summary>
		public bool UpdateContext { get; set; } = true;

		public DualPathChangedMessage(object sender) : base(sender) { }
	}
}
