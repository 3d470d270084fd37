/*
 * Messenger message naming a device and the channel types to clear for it. The channel sequence is
 * stored as given, so a lazy query is only evaluated when a subscriber enumerates it.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Monitoring;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Messages.ConfigurationMessages
{
	public class ClearChannelFromMapMessage : MvxMessage
	{
		public IDevice Device { get; set; }
		public IEnumerable<ChannelType> ChannelsToClear { get; set; }

		public ClearChannelFromMapMessage(object sender, IDevice device, IEnumerable<ChannelType> channelsToClear) : base(sender)
		{
			Device = device;
			ChannelsToClear = channelsToClear;
		}
	}
}
