/*
 * Carries its sender and a settable UpdateContext flag, which is true unless a caller clears it.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class ConnectionChannelsChangedMessage : MvxMessage
    {
        public bool UpdateContext { get; set; } = true;

        public ConnectionChannelsChangedMessage(object sender) : base(sender)
        {
        }
    }
}
