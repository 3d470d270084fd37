/*
 * Messenger message naming a user observable to remove, along with a callback. This class never
 * invokes RemovedAction itself, so running it is left to the handler.
 */
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	public class RemoveUserMessage : MvxMessage
	{
		public UserObservable User { get; }
		public Action RemovedAction { get; }

		public RemoveUserMessage(object sender, UserObservable user, Action removedAction) : base(sender)
		{
			User = user;
			RemovedAction = removedAction;
		}
	}
}
