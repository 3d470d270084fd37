/*
 * Messenger message carrying one NewZoneOrDevice value from the sender to subscribers. The
 * property can be reassigned after construction.
 */
using GaltaLio.Models.NewZoneOrDevice;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class NewZoneOrDeviceMessage : MvxMessage
	{
		public NewZoneOrDevice NewZoneOrDevice { get; set; }

		public NewZoneOrDeviceMessage(object sender, NewZoneOrDevice newZoneOrDevice) : base(sender)
		{
			NewZoneOrDevice = newZoneOrDevice;
		}
	}
}
