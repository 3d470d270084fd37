/*
 * Carries only its sender; subscribers act on the message type itself, without any payload.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class ConfigurationFailedToInitializeMessage : MvxMessage
    {
        public ConfigurationFailedToInitializeMessage(object sender) : base(sender)
        {
        }
    }
}
