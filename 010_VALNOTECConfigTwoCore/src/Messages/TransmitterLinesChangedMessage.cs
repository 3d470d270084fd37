/*
 * Messenger message describing a change to a transmitter line's id or role.
 */
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class TransmitterLinesChangedMessage : MvxMessage
	{
		public int OldId { get; set; }
		public int NewId { get; set; }
		public bool IsRoleChanged { get; set; }
		public WiredInputOutputTransmitterViewModel ViewModel { get; set; }

		public TransmitterLinesChangedMessage(object sender) : base(sender)
		{
			// Both ids start at -1, so a handler can tell which of them the sender set.
			OldId = NewId = -1;
			// Uses an as cast, so the view model is null unless the sender is a
			// WiredInputOutputTransmitterViewModel.
			ViewModel = sender as WiredInputOutputTransmitterViewModel;
		}
	}
}
