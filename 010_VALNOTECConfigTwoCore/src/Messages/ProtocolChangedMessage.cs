/*
 * Messenger message carrying a monitoring station protocol type. The value is fixed once the
 * message is constructed.
 */
using GaltaLio.Domain.Device;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ProtocolChangedMessage : MvxMessage
	{
		public MonitoringStationProtocolType ProtocolType { get; }

		public ProtocolChangedMessage(object sender, MonitoringStationProtocolType protocolType) : base(sender)
		{
			ProtocolType = protocolType;
		}
	}


}
