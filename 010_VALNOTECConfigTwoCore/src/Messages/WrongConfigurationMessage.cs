using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class WrongConfigurationMessage : MvxMessage
    {
        /// <summary>
        /// Published when a configuration is rejected as wrong.
        /// </summary>
        public WrongConfigurationMessage(object sender) : base(sender)
        {
        }
    }
}
