/*
 * Messenger message carrying a device type and serial number. The type is read-only, but the
 * serial number can still be reassigned after construction.
 */
using GaltaLio.Domain.Device;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ReceivedDeviceBasicInfoMessage : MvxMessage
	{
		public DeviceType Type { get; }
		public string SerialNumber { get; set; }

		public ReceivedDeviceBasicInfoMessage(object sender, DeviceType type, string serialNumber) : base(sender)
		{
			Type = type;
			SerialNumber = serialNumber;
		}
	}
}
