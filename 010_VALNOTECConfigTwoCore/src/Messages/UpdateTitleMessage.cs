/*
 * Carries its sender and a ConfigurationTitle model, fixed in the constructor and exposed
 * read-only to subscribers of this message type.
 */
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class UpdateTitleMessage : MvxMessage
    {
        public ConfigurationTitle ConfigurationTitle { get; }

        public UpdateTitleMessage(object sender, ConfigurationTitle configurationTitle) : base(sender)
        {
            ConfigurationTitle = configurationTitle;
        }
    }
}
