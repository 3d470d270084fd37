/*
 * Messenger message with no payload, so subscribers receive only its type and sender.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class CheckMissingSmartHomeDevicesMessage : MvxMessage
	{
		public CheckMissingSmartHomeDevicesMessage(object sender) : base(sender) { }
	}
}
