/*
 * Messenger message with four flags that select which parts of the summary to refresh.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class RefreshSummaryMessage : MvxMessage
	{
		public bool RefreshMain { get; set; }
		public bool RefreshDevices { get; set; }
		public bool RefreshChannels { get; set; }
		public bool RefreshUsers { get; set; }

		/// <summary>
		/// The sender-only form passes true, so all four flags start set.
		/// </summary>
		public RefreshSummaryMessage(object sender) : this(sender, true) 
		{
		}

		public RefreshSummaryMessage(object sender, bool refreshAll) : base(sender)
		{
			// A single value sets every flag, so a sender that wants a partial refresh passes
			// false and then sets the flags it needs.
			RefreshMain = RefreshDevices = RefreshChannels = RefreshUsers = refreshAll;
		}
	}
}
