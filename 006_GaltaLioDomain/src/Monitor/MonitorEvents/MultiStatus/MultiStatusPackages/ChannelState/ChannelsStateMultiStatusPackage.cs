/*
 * Turns a channels-state package into one ChannelState per payload byte. Deserialize first lets
 * the base class read the length byte and the payload. It then walks the bytes in order and takes
 * each byte's channel type from its position, so the list keeps the wire order.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain.Monitor.MonitorEvents.Packages;

namespace GaltaLio.Domain.Monitor.MonitorEvents.MultiStatus.MultiStatusPackages.ChannelState
{
	public class ChannelsStateMultiStatusPackage : MultiStatusPackage
	{
		public override MultiStatusPackageType Type { get { return MultiStatusPackageType.ChannelsState; } }

		public ICollection<ChannelState> ChannelsState { get; set; }

		public ChannelsStateMultiStatusPackage()
		{
		}

		public ChannelsStateMultiStatusPackage(MultiStatusMonitorEvent eventCaller)
			: base(eventCaller)
		{
		}

		public override void Deserialize(BinaryReader reader)
		{
			base.Deserialize(reader);

			ChannelsState = new List<ChannelState>();

			// Byte 0 is cellular, 1 is Ethernet, 2 is SMS and 3 is Wi-Fi; a six-byte payload still
			// yields six entries.
			for (int i = 0; i < Data.Length; i++)
			{
				ChannelState channelState = new ChannelState(GetChannelType(i), Data[i]);
				ChannelsState.Add(channelState);
			}
		}

		private Monitoring.ChannelType GetChannelType(int channelNumber)
		{
			// Positions above 3 match no case and keep this initial value, so they are reported as
			// CellularNetwork.
			Monitoring.ChannelType channelType = Monitoring.ChannelType.CellularNetwork;
			switch (channelNumber)
			{
				case 0:
					channelType = Monitoring.ChannelType.CellularNetwork;
					break;
				case 1:
					channelType = Monitoring.ChannelType.Ethernet;
					break;
				case 2:
					channelType = Monitoring.ChannelType.Sms;
					break;
				case 3:
					channelType = Monitoring.ChannelType.Wifi;
					break;
			}

			return channelType;
		}

		public override string ToString()
		{
			// Each channel prints as its type followed by its set flags in braces, for example
			// "Ethernet { Enabled Connected }".
			string channelsStateString = string.Join(", ", ChannelsState.Select(c => string.Format("{0} {{ ", c.Type) +
			                                                                          (c.Enabled ? "Enabled " : string.Empty) +
			                                                                          (c.KnowState ? "KnowState " : string.Empty) +
			                                                                          (c.Connected ? "Connected " : string.Empty) +
			                                                                          (c.Errors ? "Errors " : string.Empty) +
			                                                                          (c.Active ? "Active " : string.Empty) + "}"));

			return string.Format("{0} [{1}]", Type, channelsStateString);
		}

	}
}
