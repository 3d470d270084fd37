/*
 * Messenger message naming a view model to remove, along with a callback. Nothing in this class
 * invokes RemovedAction, so running it is up to whoever handles the message.
 */
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	public class RemoveDeviceMessage : MvxMessage
	{
		public BaseViewModel ViewModel { get; }
		public Action RemovedAction { get; }

		public RemoveDeviceMessage(object sender, BaseViewModel viewModel, Action removedAction) : base(sender)
		{
			ViewModel = viewModel;
			RemovedAction = removedAction;
		}
	}
}
