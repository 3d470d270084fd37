/*
 * Carries only its sender; subscribers act on the message type itself, without any payload.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class InitializeAppConfigurationMessage : MvxMessage
    {
        public InitializeAppConfigurationMessage(object sender) : base(sender)
        {
        }
    }
}
