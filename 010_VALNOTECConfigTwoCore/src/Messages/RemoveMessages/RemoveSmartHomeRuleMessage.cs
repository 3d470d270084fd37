/*
 * Messenger message asking for removal of the rule view model that sent it, with a callback.
 * Because the sender is cast with as, the property is null when the sender is some other type.
 */
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	public class RemoveSmartHomeRuleMessage : MvxMessage
	{
		public SmartHomeRuleViewModel SmartHomeRuleViewModel { get; set; }
		public Action RemovedAction { get; }

		public RemoveSmartHomeRuleMessage(object sender, Action removedAction) : base(sender)
		{
			SmartHomeRuleViewModel = sender as SmartHomeRuleViewModel;
			RemovedAction = removedAction;
		}
	}
}
