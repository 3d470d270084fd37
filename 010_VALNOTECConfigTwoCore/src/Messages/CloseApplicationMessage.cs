using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    /// <summary>
    /// Message for closing application
    /// </summary>
    public class CloseApplicationMessage : MvxMessage
    {
        ///<inheritdoc/>
        public CloseApplicationMessage(object sender) : base(sender)
        {
        }
    }
}
