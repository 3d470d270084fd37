/*
 * Messenger message that carries only its sender and no other data.
 */
using MvvmCross.Plugin.Messenger;

namespace SelriRix.Core.Messages.ControlPanelStateMessages
{
    public class StopListeningMessage : MvxMessage
    {
        public StopListeningMessage(object sender) : base(sender)
        {
        }
    }
}
