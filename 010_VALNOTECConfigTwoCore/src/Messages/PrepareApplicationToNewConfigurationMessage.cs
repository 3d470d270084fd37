/*
 * Carries only its sender; subscribers act on the message type itself, with no payload.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class PrepareApplicationToNewConfigurationMessage : MvxMessage
    {
        public PrepareApplicationToNewConfigurationMessage(object sender) : base(sender)
        {
        }
    }
}
