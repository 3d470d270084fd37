/*
 * Messenger message naming a partition observable to remove, along with a callback. This class
 * never invokes RemovedAction itself, so running it is left to the handler.
 */
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.Plugin.Messenger;
using System;

namespace VALNOTEC.Config.Two.Core.Messages.RemoveMessages
{
	public class RemovePartitionMessage : MvxMessage
	{
		public CpxPartitionObservable Partition { get; }
		public Action RemovedAction { get; }

		public RemovePartitionMessage(object sender, CpxPartitionObservable partition, Action removedAction) : base(sender)
		{
			Partition = partition;
			RemovedAction = removedAction;
		}
	}
}
