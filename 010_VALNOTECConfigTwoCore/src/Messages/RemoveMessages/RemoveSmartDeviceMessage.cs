/*
 * Messenger message naming a smart device observable to remove, along with a callback. This class
 * never invokes RemovedAction itself, so running it is left to the handler.
 */
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	public class RemoveSmartDeviceMessage : MvxMessage
	{
		public SmartDeviceObservable SmartDevice { get; }
		public Action RemovedAction { get; }

		public RemoveSmartDeviceMessage(object sender, SmartDeviceObservable smartDevice, Action removedAction) : base(sender)
		{
			SmartDevice = smartDevice;
			RemovedAction = removedAction;
		}
	}
}
