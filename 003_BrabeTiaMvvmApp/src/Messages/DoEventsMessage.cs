/*
 * Messenger notice with no payload beyond its sender.
 */
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Messages
{
    public class DoEventsMessage : MvxMessage
    {
        public DoEventsMessage(object sender) : base(sender)
        {
        }
    }
}
