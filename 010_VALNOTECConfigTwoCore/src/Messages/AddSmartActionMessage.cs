/*
 * Messenger message that hands a collection of smart home action observables to subscribers. The
 * constructor stores the collection reference exactly as it is passed.
 */
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class AddSmartActionMessage : MvxMessage
	{
		public ICollection<SmartHomeActionObservable> Actions { get; private set; }

		public AddSmartActionMessage(object sender, ICollection<SmartHomeActionObservable> actions) : base(sender)
		{
			Actions = actions;
		}
	}
}
