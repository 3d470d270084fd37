/*
 * Carries only its sender; subscribers react to the message type alone, with no payload.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class NewConfigurationMessage : MvxMessage
    {
        public NewConfigurationMessage(object sender) : base(sender)
        {
        }
    }
}
