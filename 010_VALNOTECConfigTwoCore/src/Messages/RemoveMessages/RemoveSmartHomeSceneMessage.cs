/*
 * Internal messenger message asking for removal of the scene view model that sent it, with a
 * callback. Because the sender is cast with as, the property is null when the sender is any other
 * type.
 */
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	internal class RemoveSmartHomeSceneMessage : MvxMessage
	{
		public SmartHomeSceneViewModel SmartHomeSceneViewModel { get; set; }
		public Action RemovedAction { get; }

		public RemoveSmartHomeSceneMessage(object sender, Action removedAction) : base(sender)
		{
			SmartHomeSceneViewModel = sender as SmartHomeSceneViewModel;
			RemovedAction = removedAction;
		}
	}
}
