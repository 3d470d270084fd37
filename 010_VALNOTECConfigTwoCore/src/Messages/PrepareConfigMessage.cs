/*
 * Carries only its sender, with no payload for subscribers.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class PrepareConfigMessage : MvxMessage
    {
        public PrepareConfigMessage(object sender) : base(sender)
        {
        }
    }
}
