using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    /// <summary>
    /// Message for preparing applicatoin configuration in memory.
    /// </summary>
    public class PrepareAppConfigurationMessage : MvxMessage
    {
        /// <summary>
        /// The configuration is untyped; receivers must cast it.
        /// </summary>
        public PrepareAppConfigurationMessage(object sender, object configuration) : base(sender)
        {
            Configuration = configuration;
        }

        public object Configuration { get; }
    }
}
